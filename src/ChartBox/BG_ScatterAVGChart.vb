Namespace Global.ChartBox

    ''' <summary>
    ''' Blood glucose readings by category, the average of each category and the target band
    ''' between FTarget (lower) and UTarget (upper). Glucose is stored up to 600.
    ''' </summary>
    Public Class BG_ScatterAVGChart
        Inherits ScatterAVGChart

        Public Property TargetColor As Color = Color.LightGray
        Public Property BGLegend As String = ""
        Public Property BGAVGLegend As String = ""
        Public Property UTarget As Single
        Public Property FTarget As Single

        Private ReadOnly points As New List(Of KeyValuePair(Of Integer, Single))
        Private ReadOnly averages As New List(Of Single)

        Protected Overrides ReadOnly Property StoredMax As Single
            Get
                Return 600
            End Get
        End Property

        ''' <summary>
        ''' A reading of category x; name is the reading's date and time.
        ''' </summary>
        Public Sub AddPoint(ByVal x As String, ByVal name As String, ByVal value As Single)
            points.Add(New KeyValuePair(Of Integer, Single)(CategoryIndex(x), value))
        End Sub

        ''' <summary>
        ''' The average of the next category.
        ''' </summary>
        Public Sub AddAVGPoint(ByVal value As Single)
            averages.Add(value)
        End Sub

        Protected Overrides Sub DrawTargets(ByVal g As Graphics)
            DrawBand(g, FTarget, UTarget, TargetColor)
        End Sub

        Protected Overrides Sub DrawSeries(ByVal g As Graphics, ByVal legend As List(Of KeyValuePair(Of String, Color)))
            For Each p As KeyValuePair(Of Integer, Single) In points
                DrawPoint(g, p.Key, p.Value, Color.RoyalBlue)
            Next
            DrawAverages(g, averages, Color.Crimson)
            legend.Add(New KeyValuePair(Of String, Color)(BGLegend, Color.RoyalBlue))
            legend.Add(New KeyValuePair(Of String, Color)(BGAVGLegend, Color.Crimson))
        End Sub
    End Class
End Namespace
