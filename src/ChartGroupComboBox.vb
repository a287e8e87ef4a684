''' <summary>
''' The grouping of a BG chart: by date, hour, weekday or slot. The value is the LI_Cde the report
''' screen switches on.
''' </summary>
Public Class ChartGroupComboBox
    Dim Lang As String = PublicFunction.getGroupContext("en", "Language", My.Settings.SLang)

    Public Sub addChartGroupData()
        fill("chartgroup")
    End Sub

    Protected Sub fill(ByVal LIType As String)
        ComboBox1.DataSource = New GetData().getLanguageItem(LIType, Lang)
        ComboBox1.DisplayMember = "LI_Context"
        ComboBox1.ValueMember = "LI_Cde"
    End Sub
End Class
