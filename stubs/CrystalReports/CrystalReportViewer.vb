' STAND-IN, not Crystal Reports' viewer. It shows a report document plainly: the chart image of the
' "Images" table on top, every parameter as name and value on the left, and the rows of the
' "DataResult" table beside them.
Namespace Global.CrystalDecisions.Windows.Forms

    Public Class CrystalReportViewer
        Inherits System.Windows.Forms.Panel

        Private source As Object

        Public Property ReportSource() As Object
            Get
                Return source
            End Get
            Set(ByVal value As Object)
                source = value
                ' Crystal's viewer also takes a report file path as ReportSource; this stub casts
                ' every value to ReportDocument, so a path string throws here.
                ShowReport(CType(value, CrystalReports.Engine.ReportDocument))
            End Set
        End Property

        Private Sub ShowReport(ByVal report As CrystalReports.Engine.ReportDocument)
            Controls.Clear()
            Dim rows As New System.Windows.Forms.DataGridView With {.Dock = System.Windows.Forms.DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .Name = "DataResult"}
            Dim parameters As New System.Windows.Forms.DataGridView With {.Dock = System.Windows.Forms.DockStyle.Left, .Width = 360, .ReadOnly = True, .AllowUserToAddRows = False, .Name = "Parameters"}
            Dim chart As New System.Windows.Forms.PictureBox With {.Dock = System.Windows.Forms.DockStyle.Top, .SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage, .Name = "Images"}
            Dim values As New DataTable
            values.Columns.Add("Name")
            values.Columns.Add("Value")
            For Each p As KeyValuePair(Of String, Object) In report.ParameterValues
                values.Rows.Add(p.Key, Convert.ToString(p.Value))
            Next
            parameters.DataSource = values
            If report.DataSource IsNot Nothing Then
                rows.DataSource = report.DataSource.Tables("DataResult")
                Dim img As Object = report.DataSource.Tables("Images").Rows(0)(0)
                If TypeOf img Is Byte() Then
                    chart.Image = System.Drawing.Image.FromStream(New System.IO.MemoryStream(CType(img, Byte())))
                    chart.Height = chart.Image.Height
                End If
            End If
            Controls.Add(rows)
            Controls.Add(parameters)
            Controls.Add(chart)
        End Sub
    End Class
End Namespace
