Namespace Global.ChartBox

    ''' <summary>
    ''' Systolic and diastolic readings by category, the averages of each category and the two target
    ''' bands; where the bands overlap they take Over_TargetColor. Pressure is stored up to 300.
    ''' </summary>
    Public Class BP_ScatterAVGChart
        Inherits ScatterAVGChart

        Public Property Sys_TargetColor As Color = Color.PeachPuff
        Public Property Dia_TargetColor As Color = Color.LightGray
        Public Property Over_TargetColor As Color = Color.PaleGoldenrod
        Public Property SysLegend As String = ""
        Public Property DiaLegend As String = ""
        Public Property SysAVGLegend As String = ""
        Public Property DiaAVGLegend As String = ""
        ''' <summary>
        ''' Each band is drawn only when its upper target is above its lower one, so leaving both
        ''' targets of a pair at 0 hides that band.
        ''' </summary>
        Public Property Sys_UTarget As Single
        Public Property Sys_LTarget As Single
        Public Property Dia_UTarget As Single
        Public Property Dia_LTarget As Single

        ''' <summary>
        ''' Item1 is the category index from CategoryIndex, Item2 the systolic and Item3 the
        ''' diastolic value; the reading's name is not kept.
        ''' </summary>
        Private ReadOnly points As New List(Of Tuple(Of Integer, Single, Single))
        Private ReadOnly sysAverages As New List(Of Single)
        Private ReadOnly diaAverages As New List(Of Single)

        Protected Overrides ReadOnly Property StoredMax As Single
            Get
                ' With MaxyDivInteger 1, YPixel clamps a reading of 320 to the top edge at 300.
                Return 300
            End Get
        End Property

        ''' <summary>
        ''' A reading of category x; name is the reading's date and time.
        ''' </summary>
        Public Sub AddPoint(ByVal x As String, ByVal name As String, ByVal sys As Single, ByVal dia As Single)
            points.Add(Tuple.Create(CategoryIndex(x), sys, dia))
        End Sub

        ''' <summary>
        ''' The averages of the next category.
        ''' </summary>
        Public Sub AddAVGPoint(ByVal sys As Single, ByVal dia As Single)
            ' The nth call's averages are drawn over the nth category, so calls must follow the
            ' order in which AddPoint first met each category; a 0 average is left out of its
            ' line.
            sysAverages.Add(sys)
            diaAverages.Add(dia)
        End Sub

        Protected Overrides Sub DrawTargets(ByVal g As Graphics)
            DrawBand(g, Sys_LTarget, Sys_UTarget, Sys_TargetColor)
            DrawBand(g, Dia_LTarget, Dia_UTarget, Dia_TargetColor)
            ' This band is drawn last so it covers both bands where they meet. Systolic 100–140
            ' and diastolic 60–110 give 100–110. Systolic 90–140 and diastolic 60–90 give 90–90,
            ' which DrawBand skips.
            DrawBand(g, Math.Max(Sys_LTarget, Dia_LTarget), Math.Min(Sys_UTarget, Dia_UTarget), Over_TargetColor)
        End Sub

        Protected Overrides Sub DrawSeries(ByVal g As Graphics, ByVal legend As List(Of KeyValuePair(Of String, Color)))
            For Each p As Tuple(Of Integer, Single, Single) In points
                ' DrawPoint skips a 0 value, so a reading that has only one of the two pressures
                ' shows one marker.
                DrawPoint(g, p.Item1, p.Item2, Color.RoyalBlue)
                DrawPoint(g, p.Item1, p.Item3, Color.SeaGreen)
            Next
            DrawAverages(g, sysAverages, Color.Crimson)
            DrawAverages(g, diaAverages, Color.DarkOrange)
            ' Entries are added even when their text is empty, so the legend always shows four
            ' swatches.
            legend.Add(New KeyValuePair(Of String, Color)(SysLegend, Color.RoyalBlue))
            legend.Add(New KeyValuePair(Of String, Color)(DiaLegend, Color.SeaGreen))
            legend.Add(New KeyValuePair(Of String, Color)(SysAVGLegend, Color.Crimson))
            legend.Add(New KeyValuePair(Of String, Color)(DiaAVGLegend, Color.DarkOrange))
        End Sub
    End Class
End Namespace
