Namespace Report
    ''' <summary>
    ''' The BP report document: the chart ("Images"), the reading rows ("DataResult"), the sys, dia
    ''' and pulse statistics and the profile as parameters.
    ''' </summary>
    Public Class BPReport
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass
    End Class
End Namespace
