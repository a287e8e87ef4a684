''' <summary>
''' The grouping of a BP chart: by date, hour or weekday.
''' </summary>
Public Class BPChartGroupComboBox
    Inherits ChartGroupComboBox

    Public Sub addBPChartGroupData()
        fill("BPChartGroup")
    End Sub
End Class
