''' <summary>
''' Shows a report document in the viewer that fills the form.
''' </summary>
Public Class ReportViewForm

    Public Sub New(ByVal report As Object)
        InitializeComponent()
        CrystalReportViewer1.ReportSource = report
    End Sub
End Class
