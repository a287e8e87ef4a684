Namespace Report
    ''' <summary>
    ''' The BG report document: the chart ("Images"), the reading rows ("DataResult"), the statistics
    ''' and the profile as parameters.
    ''' </summary>
    Public Class BGReport
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass
    End Class
End Namespace
