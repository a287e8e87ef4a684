Namespace Global.ChartBox

    ''' <summary>
    ''' What the BG and BP scatter charts share: the picture, the title bar, the plot area with its
    ''' axes and labels, the x categories in the order the points come, and the legend. The y axis
    ''' runs from 0 to the stored maximum divided by MaxyDivInteger, labelled every YUnitLabel.
    ''' </summary>
    Public MustInherit Class ScatterAVGChart
        Public Property Width As Integer = 690
        Public Property Height As Integer = 404
        Public Property YLabel As String = ""
        Public Property XLabel As String = ""
        Public Property Title As String = ""
        Public Property PicColor As Color = Color.White
        Public Property ChartColor As Color = Color.White
        Public Property ShowLegend As Boolean
        Public Property ShowTitle As Boolean
        Public Property TitleHeight As Integer = 28
        Public Property TitleBackColor As Color = Color.Black
        Public Property TitleFontColor As Color = Color.White
        Public Property TitleFontSize As Single = 14
        Public Property YUnitLabel As Single = 20
        Public Property MaxyDivInteger As Single = 1

        Protected ReadOnly Categories As New List(Of String)
        Private picture As Bitmap
        Private plot As Rectangle
        Private legendItems As List(Of KeyValuePair(Of String, Color))

        ''' <summary>
        ''' The largest stored value the y axis can show, before MaxyDivInteger.
        ''' </summary>
        Protected MustOverride ReadOnly Property StoredMax As Single

        ''' <summary>
        ''' Draws the target bands under the grid.
        ''' </summary>
        Protected MustOverride Sub DrawTargets(ByVal g As Graphics)

        ''' <summary>
        ''' Draws the points and the averages, and names the legend's entries.
        ''' </summary>
        Protected MustOverride Sub DrawSeries(ByVal g As Graphics, ByVal legend As List(Of KeyValuePair(Of String, Color)))

        Public Sub initializeGraphSheet()
            picture = New Bitmap(Width, Height)
        End Sub

        ''' <summary>
        ''' The category of x, added after the others when it is new.
        ''' </summary>
        Protected Function CategoryIndex(ByVal x As String) As Integer
            If Not Categories.Contains(x) Then Categories.Add(x)
            Return Categories.IndexOf(x)
        End Function

        Protected Function XPixel(ByVal index As Integer) As Single
            Return plot.Left + (index + 0.5F) * plot.Width / Math.Max(Categories.Count, 1)
        End Function

        Protected Function YPixel(ByVal value As Single) As Single
            Dim top As Single = StoredMax / MaxyDivInteger
            Return plot.Bottom - Math.Min(Math.Max(value, 0), top) * plot.Height / top
        End Function

        ''' <summary>
        ''' Fills the band between two values across the plot; an unset (0) band is not drawn.
        ''' </summary>
        Protected Sub DrawBand(ByVal g As Graphics, ByVal lower As Single, ByVal upper As Single, ByVal c As Color)
            If upper <= lower Then Return
            Using b As New SolidBrush(c)
                g.FillRectangle(b, plot.Left, YPixel(upper), plot.Width, YPixel(lower) - YPixel(upper))
            End Using
        End Sub

        ''' <summary>
        ''' One marker a reading; a 0 value only holds its x position.
        ''' </summary>
        Protected Sub DrawPoint(ByVal g As Graphics, ByVal index As Integer, ByVal value As Single, ByVal c As Color)
            If value = 0 Then Return
            Using b As New SolidBrush(c)
                g.FillEllipse(b, XPixel(index) - 3, YPixel(value) - 3, 6, 6)
            End Using
        End Sub

        ''' <summary>
        ''' The averages joined in the order of their categories, leaving out those of value 0.
        ''' </summary>
        Protected Sub DrawAverages(ByVal g As Graphics, ByVal averages As List(Of Single), ByVal c As Color)
            Dim points As New List(Of PointF)
            For i As Integer = 0 To averages.Count - 1
                If averages(i) <> 0 Then points.Add(New PointF(XPixel(i), YPixel(averages(i))))
            Next
            Using p As New Pen(c, 2), b As New SolidBrush(c)
                If points.Count > 1 Then g.DrawLines(p, points.ToArray())
                For Each pt As PointF In points
                    g.FillRectangle(b, pt.X - 3, pt.Y - 3, 6, 6)
                Next
            End Using
        End Sub

        Public Sub DrawGraph()
            If picture Is Nothing Then initializeGraphSheet()
            Dim top As Integer = If(ShowTitle, TitleHeight, 0) + 12
            Dim bottom As Integer = If(ShowLegend, 78, 58)
            plot = New Rectangle(62, top, Width - 62 - 18, Height - top - bottom)
            Using g As Graphics = Graphics.FromImage(picture), font As New Font("Arial", 8), ink As New SolidBrush(Color.Black), axis As New Pen(Color.Black), grid As New Pen(Color.Gainsboro)
                g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                g.Clear(PicColor)
                If ShowTitle Then
                    Using back As New SolidBrush(TitleBackColor), titleInk As New SolidBrush(TitleFontColor), titleFont As New Font("Arial", TitleFontSize, FontStyle.Bold)
                        g.FillRectangle(back, 0, 0, Width, TitleHeight)
                        g.DrawString(Title, titleFont, titleInk, New RectangleF(0, 0, Width, TitleHeight), New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center})
                    End Using
                End If
                Using b As New SolidBrush(ChartColor)
                    g.FillRectangle(b, plot)
                End Using
                DrawTargets(g)

                ' y axis: labels every YUnitLabel from 0 to the top
                Dim yTop As Single = StoredMax / MaxyDivInteger
                Dim v As Single = 0
                Do While v <= yTop + 0.0001F
                    Dim y As Single = YPixel(v)
                    g.DrawLine(grid, plot.Left, y, plot.Right, y)
                    Dim s As String = v.ToString("0.##")
                    g.DrawString(s, font, ink, plot.Left - 4 - g.MeasureString(s, font).Width, y - 6)
                    v += YUnitLabel
                Loop
                Dim state As Drawing2D.GraphicsState = g.Save()
                g.TranslateTransform(4, plot.Top + plot.Height / 2.0F + g.MeasureString(YLabel, font).Width / 2)
                g.RotateTransform(-90)
                g.DrawString(YLabel, font, ink, 0, 0)
                g.Restore(state)

                ' x axis: one position a category, labels thinned out so they do not overlap
                If Categories.Count > 0 Then
                    Dim widest As Single = 1
                    For Each c As String In Categories
                        widest = Math.Max(widest, g.MeasureString(c, font).Width)
                    Next
                    Dim stepBy As Integer = CInt(Math.Ceiling(widest / (plot.Width / Categories.Count)))
                    For i As Integer = 0 To Categories.Count - 1 Step Math.Max(stepBy, 1)
                        Dim w As Single = g.MeasureString(Categories(i), font).Width
                        g.DrawString(Categories(i), font, ink, XPixel(i) - w / 2, plot.Bottom + 4)
                    Next
                End If
                g.DrawString(XLabel, font, ink, plot.Left + (plot.Width - g.MeasureString(XLabel, font).Width) / 2, plot.Bottom + 22)
                g.DrawRectangle(axis, plot)

                legendItems = New List(Of KeyValuePair(Of String, Color))
                DrawSeries(g, legendItems)
                If ShowLegend Then
                    Dim x As Single = plot.Left
                    For Each item As KeyValuePair(Of String, Color) In legendItems
                        Using b As New SolidBrush(item.Value)
                            g.FillRectangle(b, x, Height - 26, 10, 10)
                        End Using
                        g.DrawString(item.Key, font, ink, x + 14, Height - 28)
                        x += 24 + g.MeasureString(item.Key, font).Width
                    Next
                End If
            End Using
        End Sub

        Public Function saveGraph() As Byte()
            Using ms As New IO.MemoryStream
                picture.Save(ms, Imaging.ImageFormat.Png)
                Return ms.ToArray()
            End Using
        End Function
    End Class
End Namespace
