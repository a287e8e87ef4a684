' STAND-IN, not Crystal Reports, which cannot be had here. A report document only keeps what the
' program gives it (the data set and the parameter values) for CrystalReportViewer to show; there
' are no report layouts. Like the real one it is a component, which the program disposes.
Namespace Global.CrystalDecisions.CrystalReports.Engine

    Public Class ReportDocument
        Inherits ComponentModel.Component

        Friend DataSource As DataSet
        Friend ReadOnly ParameterValues As New List(Of KeyValuePair(Of String, Object))

        Public Sub SetDataSource(ByVal dataSet As DataSet)
            DataSource = dataSet
        End Sub

        ''' <summary>
        ''' A name set again keeps its place and takes the new value.
        ''' </summary>
        Public Sub SetParameterValue(ByVal name As String, ByVal val As Object)
            Dim i As Integer = ParameterValues.FindIndex(Function(p) p.Key = name)
            If i >= 0 Then
                ParameterValues(i) = New KeyValuePair(Of String, Object)(name, val)
            Else
                ParameterValues.Add(New KeyValuePair(Of String, Object)(name, val))
            End If
        End Sub
    End Class

    Public Class ReportClass
        Inherits ReportDocument
    End Class
End Namespace
