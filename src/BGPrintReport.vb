''' <summary>
''' Lets the user pick a report title, a reading condition and a chart grouping, then builds a
''' printable report of the user's BG readings and shows it in a modal viewer. PB_OK_Click drives
''' the work. It fills a DataSet with an "Images" table holding the chart bytes from getChart and a
''' "DataResult" table of formatted readings. It then sets profile, target, statistic and caption
''' parameters on the report. getChart and PB_OK_Click each read the BgDataCondition1 controls
''' themselves, so they agree only because both run in the same click, and both share UserID and
''' Lang. The mouse handlers only swap the OK button image.
''' </summary>
Public Class BGPrintReport
    Dim UserID As String
    ''' <summary>
    ''' Resolved once, when the form object is created, from the SLang setting through
    ''' getGroupContext. A later change to that setting only affects forms created afterwards.
    ''' </summary>
    Dim Lang As String = PublicFunction.getGroupContext("en", "Language", My.Settings.SLang)

    ''' <summary>
    ''' InitializeComponent must run first so the designer controls exist before Load fills them.
    ''' The stored user id is passed to every later data, target and profile lookup.
    ''' </summary>
    Public Sub New(ByVal user As String)
        InitializeComponent()
        UserID = user
    End Sub

    Private Sub BGPrintReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The condition and chart-group combos are filled before the title list is bound.
        ' ComboBox1 shows LI_Context and holds LI_Cde, and its displayed text later becomes both
        ' the chart title and the ReportTitle parameter.
        BgDataCondition1.addComboBoxData()
        ChartGroupComboBox1.addChartGroupData()
        Dim getDa As New GetData
        ComboBox1.DataSource = getDa.getLanguageItem("BGReportName", Lang)
        ComboBox1.DisplayMember = "LI_Context"
        ComboBox1.ValueMember = "LI_Cde"
        ' The tooltip and both label captions come from MainForm.Default.rm, the same source used
        ' for every caption in the report below.
        setToolTip()
        Label1.Text = MainForm.Default.rm.GetString("Report_Name")
        Label2.Text = MainForm.Default.rm.GetString("Condition_CharGroup")
    End Sub

    Private Sub setToolTip()
        TT_BGPrintReport.SetToolTip(Me.PB_OK, MainForm.Default.rm.GetString("Button_Query"))
    End Sub

    ''' <summary>
    ''' Renders a scatter chart plus a running-average series for the current conditions and returns
    ''' the image bytes from saveGraph. Any exception is shown in a message box and Nothing is
    ''' returned, and PB_OK_Click stores that result as the image cell unchanged. Points are
    ''' appended in the row order GetData returns, so the x-axis order is that row order.
    ''' </summary>
    Public Function getChart() As Byte()
        Try
            Dim roundStatus As Boolean = True
            Dim rangeF As Boolean = False
            ' rangeF is True only when condition value 5 is selected and RadioButton1 is checked.
            ' For example, value 5 with RadioButton1 unchecked gives False. PB_OK_Click repeats
            ' the same test, so both places must change together.
            If Convert.ToInt32(BgDataCondition1.ComboBox1.SelectedValue) = 5 AndAlso BgDataCondition1.RadioButton1.Checked Then
                rangeF = True
            Else
                rangeF = False
            End If

            ' Only the date part of each picker is used; the time of day is dropped before
            ' querying.
            Dim bDate As Date = BgDataCondition1.DTP_BGFrom.Value.Date
            Dim eDate As Date = BgDataCondition1.DTP_BGTo.Value.Date
            Dim slot As Integer = Convert.ToInt32(BgDataCondition1.SlotComboBox1.ComboBox1.SelectedValue)
            ' initializeGraphSheet is called after the first colour and legend assignments and
            ' before the title settings. PicColor and TargetColor are then assigned again, so
            ' White and Moccasin are the values left on the chart when it is drawn.
            Dim Scatterchart As New ChartBox.BG_ScatterAVGChart()
            With Scatterchart
                .Width = 690
                .Height = 404

                ' The Y label is the localized BG caption followed by the unit name for the
                ' SBGUnit setting in parentheses.
                .YLabel = MainForm.Default.rm.GetString("BG") & " (" & PublicFunction.getGroupContext(Lang, "BGUnit", My.Settings.SBGUnit) & ")"

                .PicColor = Color.LightBlue
                .TargetColor = Color.LightGray
                .BGLegend = MainForm.Default.rm.GetString("BG")
                .BGAVGLegend = MainForm.Default.rm.GetString("RAVG") & "(" & MainForm.Default.rm.GetString("BG") & ")"
                .initializeGraphSheet()
                .ShowLegend = True
                .ShowTitle = True
                .TitleHeight = 28
                .TitleBackColor = Color.Black
                .TitleFontColor = Color.White
                .TitleFontSize = 14
                .Title = ComboBox1.Text
                .PicColor = Color.White
                .ChartColor = Color.MintCream
                .TargetColor = Color.Moccasin
            End With

            ' This one GetData instance serves both the point query and the average query in every
            ' branch below.
            Dim data As GetData = New GetData(UserID)
            Dim DT As DataTable, AVGDT As DataTable
            ' The chart-group value picks the x-axis grouping: 4 uses slot names, 3 uses weekday
            ' names, 2 uses a numeric XAis, and 1 or any other value uses dates. Each branch adds
            ' the scatter points first, then the average points. Both loops insert zero-valued
            ' fillers so that missing positions between adjacent rows still occupy an x slot.
            Select Case Convert.ToInt16(ChartGroupComboBox1.ComboBox1.SelectedValue)
                Case 4
                    Scatterchart.XLabel = PublicFunction.getGroupContext(Lang, "chartgroup", 4)
                    DT = data.getBGChartScatterData1(GetData.ChartGroup.MSlot, bDate, eDate, Lang, Convert.ToInt16(slot), rangeF)
                    For i As Integer = 0 To DT.Rows.Count - 1
                        '補缺的資料
                        If i > 0 AndAlso PublicFunction.getGroupCde(Lang, "slot", DT.Rows(i).Item("XAis").ToString) - PublicFunction.getGroupCde(Lang, "slot", DT.Rows(i - 1).Item("XAis").ToString) > 1 Then
                            For s As Integer = 1 To PublicFunction.getGroupCde(Lang, "slot", DT.Rows(i).Item("XAis").ToString) - PublicFunction.getGroupCde(Lang, "slot", DT.Rows(i - 1).Item("XAis").ToString) - 1
                                Dim xName As String = PublicFunction.getGroupContext(Lang, "slot", PublicFunction.getGroupCde(Lang, "slot", DT.Rows(i - 1).Item("XAis").ToString) + s)
                                Scatterchart.AddPoint(xName, "", 0.0F)
                            Next
                        End If

                        ' The point text joins the formatted date and time. roundStatus, derived
                        ' from MR_MProjCode, is passed with the raw MR_Value1 to chFormValue_BG
                        ' for each row separately.
                        Dim DateStr As String = PublicFunction.transOSDate(DT.Rows(i).Item("MR_Date")) + " " + PublicFunction.transOSTime(DT.Rows(i).Item("MR_Time"))
                        roundStatus = PublicFunction.getRoundStatus(DT.Rows(i).Item("MR_MProjCode").ToString)
                        Scatterchart.AddPoint(DT.Rows(i).Item("XAis").ToString, DateStr, PublicFunction.chFormValue_BG(Convert.ToSingle(DT.Rows(i).Item("MR_Value1")), roundStatus))
                    Next

                    ' The average query takes the same grouping and arguments. AddAVGPoint
                    ' receives only a value, so the average series lines up with the x positions
                    ' purely through insertion order and its own gap filling.
                    AVGDT = data.getBGChartScatterAVGData1(GetData.ChartGroup.MSlot, bDate, eDate, Lang, Convert.ToInt16(slot), rangeF)
                    For i As Integer = 0 To AVGDT.Rows.Count - 1
                        '補缺的資料
                        If i > 0 AndAlso PublicFunction.getGroupCde(Lang, "slot", AVGDT.Rows(i).Item("XAis").ToString) - PublicFunction.getGroupCde(Lang, "slot", AVGDT.Rows(i - 1).Item("XAis").ToString) > 1 Then
                            For s As Integer = 1 To PublicFunction.getGroupCde(Lang, "slot", AVGDT.Rows(i).Item("XAis").ToString) - PublicFunction.getGroupCde(Lang, "slot", AVGDT.Rows(i - 1).Item("XAis").ToString) - 1
                                Scatterchart.AddAVGPoint(0.0F)
                            Next
                        End If
                        Scatterchart.AddAVGPoint(Convert.ToSingle(AVGDT.Rows(i).Item("MR_Avg")))
                    Next

                Case 3
                    Scatterchart.XLabel = PublicFunction.getGroupContext(Lang, "chartgroup", 3)
                    DT = data.getBGChartScatterData1(GetData.ChartGroup.MWeek, bDate, eDate, Lang, Convert.ToInt16(slot), rangeF)
                    For i As Integer = 0 To DT.Rows.Count - 1
                        '補缺的資料
                        If i > 0 AndAlso PublicFunction.getGroupCde(Lang, "WeekDayName", DT.Rows(i).Item("XAis").ToString) - PublicFunction.getGroupCde(Lang, "WeekDayName", DT.Rows(i - 1).Item("XAis").ToString) > 1 Then
                            For s As Integer = 1 To PublicFunction.getGroupCde(Lang, "WeekDayName", DT.Rows(i).Item("XAis").ToString) - PublicFunction.getGroupCde(Lang, "WeekDayName", DT.Rows(i - 1).Item("XAis").ToString) - 1
                                Dim xName As String = PublicFunction.getGroupContext(Lang, "WeekDayName", PublicFunction.getGroupCde(Lang, "WeekDayName", DT.Rows(i - 1).Item("XAis").ToString) + s)
                                Scatterchart.AddPoint(xName, "", 0.0F)
                            Next
                        End If

                        Dim DateStr As String = PublicFunction.transOSDate(DT.Rows(i).Item("MR_Date")) + " " + PublicFunction.transOSTime(DT.Rows(i).Item("MR_Time"))
                        roundStatus = PublicFunction.getRoundStatus(DT.Rows(i).Item("MR_MProjCode").ToString)
                        Scatterchart.AddPoint(DT.Rows(i).Item("XAis").ToString, DateStr, PublicFunction.chFormValue_BG(Convert.ToSingle(DT.Rows(i).Item("MR_Value1")), roundStatus))
                    Next

                    AVGDT = data.getBGChartScatterAVGData1(GetData.ChartGroup.MWeek, bDate, eDate, Lang, Convert.ToInt16(slot), rangeF)
                    For i As Integer = 0 To AVGDT.Rows.Count - 1
                        '補缺的資料
                        If i > 0 AndAlso PublicFunction.getGroupCde(Lang, "WeekDayName", AVGDT.Rows(i).Item("XAis").ToString) - PublicFunction.getGroupCde(Lang, "WeekDayName", AVGDT.Rows(i - 1).Item("XAis").ToString) > 1 Then
                            For s As Integer = 1 To PublicFunction.getGroupCde(Lang, "WeekDayName", AVGDT.Rows(i).Item("XAis").ToString) - PublicFunction.getGroupCde(Lang, "WeekDayName", AVGDT.Rows(i - 1).Item("XAis").ToString) - 1
                                Scatterchart.AddAVGPoint(0.0F)
                            Next
                        End If
                        Scatterchart.AddAVGPoint(Convert.ToSingle(AVGDT.Rows(i).Item("MR_Avg")))
                    Next
                Case 2
                    Scatterchart.XLabel = PublicFunction.getGroupContext(Lang, "chartgroup", 2)
                    DT = data.getBGChartScatterData1(GetData.ChartGroup.MTime, bDate, eDate, Lang, Convert.ToInt16(slot), rangeF)
                    For i As Integer = 0 To DT.Rows.Count - 1
                        '補缺的資料
                        If i > 0 AndAlso Convert.ToInt32(DT.Rows(i).Item("XAis")) - Convert.ToInt32(DT.Rows(i - 1).Item("XAis")) > 1 Then
                            For s As Integer = 1 To Convert.ToInt32(DT.Rows(i).Item("XAis")) - Convert.ToInt32(DT.Rows(i - 1).Item("XAis")) - 1
                                Scatterchart.AddPoint(Convert.ToString(Convert.ToInt32(DT.Rows(i - 1).Item("XAis")) + s), "", 0.0F)
                            Next
                        End If
                        Dim DateStr As String = PublicFunction.transOSDate(DT.Rows(i).Item("MR_Date")) + " " + PublicFunction.transOSTime(DT.Rows(i).Item("MR_Time"))
                        roundStatus = PublicFunction.getRoundStatus(DT.Rows(i).Item("MR_MProjCode").ToString)
                        Scatterchart.AddPoint(DT.Rows(i).Item("XAis").ToString, DateStr, PublicFunction.chFormValue_BG(Convert.ToSingle(DT.Rows(i).Item("MR_Value1")), roundStatus))
                    Next
                    AVGDT = data.getBGChartScatterAVGData1(GetData.ChartGroup.MTime, bDate, eDate, Lang, Convert.ToInt16(slot), rangeF)
                    For i As Integer = 0 To AVGDT.Rows.Count - 1
                        '補缺的資料
                        If i > 0 AndAlso Convert.ToInt32(AVGDT.Rows(i).Item("XAis")) - Convert.ToInt32(AVGDT.Rows(i - 1).Item("XAis")) > 1 Then
                            For s As Integer = 1 To Convert.ToInt32(AVGDT.Rows(i).Item("XAis")) - Convert.ToInt32(AVGDT.Rows(i - 1).Item("XAis")) - 1
                                Scatterchart.AddAVGPoint(0.0F)
                            Next
                        End If
                        Scatterchart.AddAVGPoint(Convert.ToSingle(AVGDT.Rows(i).Item("MR_Avg")))
                    Next
                Case 1
                    Scatterchart.XLabel = PublicFunction.getGroupContext(Lang, "chartgroup", 1)
                    DT = data.getBGChartScatterData1(GetData.ChartGroup.MDate, bDate, eDate, Lang, Convert.ToInt16(slot), rangeF)
                    For i As Integer = 0 To DT.Rows.Count - 1
                        '補缺的資料
                        If i > 0 AndAlso DateDiff(DateInterval.Day, Convert.ToDateTime(DT.Rows(i - 1).Item("XAis")), Convert.ToDateTime(DT.Rows(i).Item("XAis"))) > 1 Then
                            For s As Integer = 1 To DateDiff(DateInterval.Day, Convert.ToDateTime(DT.Rows(i - 1).Item("XAis")), Convert.ToDateTime(DT.Rows(i).Item("XAis"))) - 1
                                Scatterchart.AddPoint(PublicFunction.transOSDate(DateAdd(DateInterval.Day, s, Convert.ToDateTime(DT.Rows(i - 1).Item("XAis")))), "", 0.0F)
                            Next
                        End If
                        Dim DateStr As String = PublicFunction.transOSDate(DT.Rows(i).Item("MR_Date")) + " " + PublicFunction.transOSTime(DT.Rows(i).Item("MR_Time"))
                        roundStatus = PublicFunction.getRoundStatus(DT.Rows(i).Item("MR_MProjCode").ToString)
                        ' Data-row labels also go through transOSDate, so real and filler labels
                        ' on the date axis share one format.
                        Scatterchart.AddPoint(PublicFunction.transOSDate(DT.Rows(i).Item("XAis")), DateStr, PublicFunction.chFormValue_BG(Convert.ToSingle(DT.Rows(i).Item("MR_Value1")), roundStatus))
                    Next
                    AVGDT = data.getBGChartScatterAVGData1(GetData.ChartGroup.MDate, bDate, eDate, Lang, Convert.ToInt16(slot), rangeF)
                    For i As Integer = 0 To AVGDT.Rows.Count - 1
                        '補缺的資料
                        If i > 0 AndAlso DateDiff(DateInterval.Day, Convert.ToDateTime(AVGDT.Rows(i - 1).Item("XAis")), Convert.ToDateTime(AVGDT.Rows(i).Item("XAis"))) > 1 Then
                            For s As Integer = 1 To DateDiff(DateInterval.Day, Convert.ToDateTime(AVGDT.Rows(i - 1).Item("XAis")), Convert.ToDateTime(AVGDT.Rows(i).Item("XAis"))) - 1
                                Scatterchart.AddAVGPoint(0.0F)
                            Next
                        End If
                        Scatterchart.AddAVGPoint(Convert.ToSingle(AVGDT.Rows(i).Item("MR_Avg")))
                    Next
                Case Else
                    ' Any unrecognised chart-group value falls back to date grouping and uses the
                    ' label of group 1.
                    Scatterchart.XLabel = PublicFunction.getGroupContext(Lang, "chartgroup", 1)
                    DT = data.getBGChartScatterData1(GetData.ChartGroup.MDate, bDate, eDate, Lang, Convert.ToInt16(slot), rangeF)
                    For i As Integer = 0 To DT.Rows.Count - 1
                        '補缺的資料
                        If i > 0 AndAlso DateDiff(DateInterval.Day, Convert.ToDateTime(DT.Rows(i - 1).Item("XAis")), Convert.ToDateTime(DT.Rows(i).Item("XAis"))) > 1 Then
                            ' In this default branch too the filler labels come from transOSDate,
                            ' as the data rows do.
                            For s As Integer = 1 To DateDiff(DateInterval.Day, Convert.ToDateTime(DT.Rows(i - 1).Item("XAis")), Convert.ToDateTime(DT.Rows(i).Item("XAis"))) - 1
                                Scatterchart.AddPoint(PublicFunction.transOSDate(DateAdd(DateInterval.Day, s, Convert.ToDateTime(DT.Rows(i - 1).Item("XAis")))), "", 0.0F)
                            Next
                        End If
                        Dim DateStr As String = PublicFunction.transOSDate(DT.Rows(i).Item("MR_Date")) + " " + PublicFunction.transOSTime(DT.Rows(i).Item("MR_Time"))
                        roundStatus = PublicFunction.getRoundStatus(DT.Rows(i).Item("MR_MProjCode").ToString)
                        Scatterchart.AddPoint(PublicFunction.transOSDate(DT.Rows(i).Item("XAis")), DateStr, PublicFunction.chFormValue_BG(Convert.ToSingle(DT.Rows(i).Item("MR_Value1")), roundStatus))
                    Next
                    AVGDT = data.getBGChartScatterAVGData1(GetData.ChartGroup.MDate, bDate, eDate, Lang, Convert.ToInt16(slot), rangeF)
                    For i As Integer = 0 To AVGDT.Rows.Count - 1
                        '補缺的資料
                        If i > 0 AndAlso DateDiff(DateInterval.Day, Convert.ToDateTime(AVGDT.Rows(i - 1).Item("XAis")), Convert.ToDateTime(AVGDT.Rows(i).Item("XAis"))) > 1 Then
                            For s As Integer = 1 To DateDiff(DateInterval.Day, Convert.ToDateTime(AVGDT.Rows(i - 1).Item("XAis")), Convert.ToDateTime(AVGDT.Rows(i).Item("XAis"))) - 1
                                Scatterchart.AddAVGPoint(0.0F)
                            Next
                        End If
                        Scatterchart.AddAVGPoint(Convert.ToSingle(AVGDT.Rows(i).Item("MR_Avg")))
                    Next
            End Select

            ' Y-axis settings follow the BG unit: unit 1 sets YUnitLabel 20 and MaxyDivInteger 1,
            ' unit 2 sets 1 and 18, and any other value leaves the chart's own values.
            If My.Settings.SBGUnit = 1 Then
                Scatterchart.YUnitLabel = 20
                Scatterchart.MaxyDivInteger = 1
            ElseIf My.Settings.SBGUnit = 2 Then
                Scatterchart.YUnitLabel = 1
                Scatterchart.MaxyDivInteger = 18
            End If

            ' The upper and lower target lines come from the user's stored targets passed through
            ' chFormValue_BG. They are assigned before DrawGraph runs.
            Scatterchart.UTarget = PublicFunction.chFormValue_BG(PublicFunction.getUserTarget(UserID, PublicFunction.TargetType.UpperTarget))
            Scatterchart.FTarget = PublicFunction.chFormValue_BG(PublicFunction.getUserTarget(UserID, PublicFunction.TargetType.LowerTarget))
            Scatterchart.DrawGraph()
            Dim ReturnArray As Byte()
            ' The bytes are taken only after DrawGraph, and the local chart reference is cleared
            ' before returning.
            ReturnArray = Scatterchart.saveGraph
            Scatterchart = Nothing
            Return ReturnArray
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds and shows the full report: the chart image, the reading rows, profile and target
    ''' parameters, four statistic groups with percentages, and localized captions. Focus moves to
    ''' BgDataCondition1.Label3 before any condition value is read, and the wait cursor is shown
    ''' while the report is built.
    ''' </summary>
    Private Sub PB_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB_OK.Click
        BgDataCondition1.Label3.Focus()

        Me.Cursor = Cursors.WaitCursor

        Dim TotalDataSet As New DataSet
        TotalDataSet.Tables.Add("Images")
        ' The Images table has a single byte-array column "img" and exactly one row, which holds
        ' getChart's result, or Nothing if the chart failed.
        TotalDataSet.Tables(0).Columns.Add("img", System.Type.GetType("System.Byte[]"))
        Dim r As DataRow = TotalDataSet.Tables(0).NewRow()
        r(0) = getChart()
        TotalDataSet.Tables(0).Rows.Add(r)
        'DataTable 1
        TotalDataSet.Tables.Add("DataResult")
        ' Readings are copied into these columns by position, so getBGReportData must return
        ' MR_Date, MR_Time, MR_Slot, MR_Value1, LI_Context and MR_Note in this order. It must also
        ' return one extra final column that is read for getRoundStatus.
        TotalDataSet.Tables(1).Columns.Add("MR_Date", System.Type.GetType("System.String"))
        TotalDataSet.Tables(1).Columns.Add("MR_Time", System.Type.GetType("System.String"))
        TotalDataSet.Tables(1).Columns.Add("MR_Slot", System.Type.GetType("System.Int32"))
        TotalDataSet.Tables(1).Columns.Add("MR_Value1", System.Type.GetType("System.String"))
        TotalDataSet.Tables(1).Columns.Add("LI_Context", System.Type.GetType("System.String"))
        TotalDataSet.Tables(1).Columns.Add("MR_Note", System.Type.GetType("System.String"))

        Dim data As New GetData(UserID)

        Dim rangeF As Boolean = False

        If Convert.ToInt32(BgDataCondition1.ComboBox1.SelectedValue) = 5 AndAlso BgDataCondition1.RadioButton1.Checked Then
            rangeF = True
        Else
            rangeF = False
        End If

        Dim bDate As Date = BgDataCondition1.DTP_BGFrom.Value.Date
        Dim eDate As Date = BgDataCondition1.DTP_BGTo.Value.Date
        Dim Slot As Integer = Convert.ToInt32(BgDataCondition1.SlotComboBox1.ComboBox1.SelectedValue)

        Dim dt As DataTable
        ' The same dates, slot and range flag as the chart are used, so the table and the chart
        ' cover one selection.
        dt = data.getBGReportData(bDate, eDate, Convert.ToInt16(Slot), Lang, rangeF)
        Dim d As New GetData
        Dim unit As String = d.getUSSMeterName(UserID)

        Dim dr As DataRow
        Dim roundStatus As Boolean = True
        ' For each reading, every column except the last is copied by index, and the last only
        ' feeds getRoundStatus. For example, with seven source columns, indexes 0 to 5 are copied
        ' and index 6 sets roundStatus.
        For i As Integer = 0 To dt.Rows.Count - 1
            dr = TotalDataSet.Tables(1).NewRow
            For j As Integer = 0 To dt.Columns.Count - 1
                If j = dt.Columns.Count - 1 Then
                    roundStatus = PublicFunction.getRoundStatus(dt.Rows(i).Item(j).ToString)

                Else
                    dr(j) = dt.Rows(i).Item(j)
                End If
            Next

            ' roundStatus holds the value from the last column by this point, because the inner loop
            ' has already run. Column 3 (MR_Value1) is then replaced with its display text.
            dr(3) = PublicFunction.setBGDisplay(Convert.ToSingle(dr(3)), roundStatus)
            ' The raw date and time cells are overwritten with display text, which the
            ' string-typed MR_Date and MR_Time columns accept.
            dr(0) = PublicFunction.transOSDate(dr(0))
            dr(1) = PublicFunction.transOSTime(dr(1))

            TotalDataSet.Tables(1).Rows.Add(dr)
        Next

        Dim BgChartReport As New Teldalor.Report.BGReport
        ' Both tables are handed to the report before any parameter is set.
        BgChartReport.SetDataSource(TotalDataSet)
        BgChartReport.SetParameterValue("ReportTitle", ComboBox1.Text)
        BgChartReport.SetParameterValue("UserName", PublicFunction.getUserData(UserID, PublicFunction.UserDataType.Name))
        BgChartReport.SetParameterValue("Birthday", PublicFunction.transOSDate(PublicFunction.getUserData(UserID, PublicFunction.UserDataType.Birthdat)))
        BgChartReport.SetParameterValue("Sex", PublicFunction.getUserData(UserID, PublicFunction.UserDataType.Sex))
        ' Height text depends on SHeightUnit. Unit 1 gives a rounded value, a space and the unit
        ' name. Unit 2 joins Height1 with the feet caption and Height2 with the inch caption, for
        ' example "5" feet text "7" inch text. Any other setting leaves Height unset.
        If My.Settings.SHeightUnit = 1 Then
            BgChartReport.SetParameterValue("Height", PublicFunction.Round4To5(Convert.ToSingle(PublicFunction.getUserData(UserID, PublicFunction.UserDataType.Height))).ToString + " " + PublicFunction.getGroupContext(Lang, "HeightUnit", My.Settings.SHeightUnit))
        ElseIf My.Settings.SHeightUnit = 2 Then
            BgChartReport.SetParameterValue("Height", PublicFunction.Round4To5(Convert.ToSingle(PublicFunction.getUserData(UserID, PublicFunction.UserDataType.Height1))).ToString + MainForm.Default.rm.GetString("UserProfile_feet") + PublicFunction.Round4To5(Convert.ToSingle(PublicFunction.getUserData(UserID, PublicFunction.UserDataType.Height2))).ToString + MainForm.Default.rm.GetString("UserProfile_inch"))
        End If
        ' Weight is converted with chFormValue_Weight, rounded with Round4To5, and followed by the
        ' unit name for SWeightUnit.
        BgChartReport.SetParameterValue("Weight", PublicFunction.Round4To5(PublicFunction.chFormValue_Weight(Convert.ToSingle(PublicFunction.getUserData(UserID, PublicFunction.UserDataType.Weight)))).ToString + " " + PublicFunction.getGroupContext(Lang, "WeightUnit", My.Settings.SWeightUnit))

        If My.Settings.SBGUnit = 1 Then
            ' The parameter names are spelled "UTraget" and "LTraget" and are passed exactly as
            ' written. Unit 1 converts the stored targets with chFormValue_BG, unit 2 reads them
            ' from getUserTargetF, and any other unit sets neither.
            BgChartReport.SetParameterValue("UTraget", PublicFunction.chFormValue_BG(PublicFunction.getUserTarget(UserID, PublicFunction.TargetType.UpperTarget)).ToString)
            BgChartReport.SetParameterValue("LTraget", PublicFunction.chFormValue_BG(PublicFunction.getUserTarget(UserID, PublicFunction.TargetType.LowerTarget)).ToString)
        ElseIf My.Settings.SBGUnit = 2 Then
            BgChartReport.SetParameterValue("UTraget", PublicFunction.getUserTargetF(UserID, PublicFunction.TargetType.UpperTarget).ToString)
            BgChartReport.SetParameterValue("LTraget", PublicFunction.getUserTargetF(UserID, PublicFunction.TargetType.LowerTarget).ToString)
        End If

        BgChartReport.SetParameterValue("BG_Unit", PublicFunction.getGroupContext(Lang, "BGUnit", My.Settings.SBGUnit))
        BgChartReport.SetParameterValue("BG_UnitType", My.Settings.SBGUnit)
        '統計-------------------------------------------------------------------------------------
        Dim N1 As String
        Dim AVG1 As String
        Dim Max1 As String
        Dim Min1 As String
        Dim SD1 As String
        ' getBGReportSTData fills the count, average, max, min and SD strings through its last
        ' five arguments. Across the four calls only the two limit arguments change: (0,0),
        ' (upper,0), (upper,lower) and (0,lower). These match, in order, the All, Above, Within
        ' and Below captions set later.
        data.getBGReportSTData(bDate, eDate, Convert.ToInt16(Slot), Lang, rangeF, 0, 0, N1, AVG1, Max1, Min1, SD1)
        Dim _N1 As Int32 = Convert.ToInt32(N1)
        ' A non-numeric count throws before the report is shown.
        BgChartReport.SetParameterValue("N1", _N1)
        BgChartReport.SetParameterValue("AVG1", AVG1)
        BgChartReport.SetParameterValue("Max1", Max1)
        BgChartReport.SetParameterValue("Min1", Min1)
        BgChartReport.SetParameterValue("SD1", SD1)

        Dim N2 As String
        Dim AVG2 As String
        Dim Max2 As String
        Dim Min2 As String
        Dim SD2 As String
        Dim _N2 As Int32
        Dim _N3 As Int32
        Dim _N4 As Int32
        ' Unit 1 reads whole-number targets through getUserTarget. Every other unit value takes
        ' Double targets from getUserTarget_1, so fractional limits are kept in that branch.
        If My.Settings.SBGUnit = 1 Then
            Dim _utarget As Int32 = PublicFunction.getUserTarget(UserID, PublicFunction.TargetType.UpperTarget)
            Dim _ftarget As Int32 = PublicFunction.getUserTarget(UserID, PublicFunction.TargetType.LowerTarget)
            ' Each count string is converted with Convert.ToInt32 so it can be used later as the
            ' divisor or dividend of the percentages.
            data.getBGReportSTData(bDate, eDate, Convert.ToInt16(Slot), Lang, rangeF, _utarget, 0, N2, AVG2, Max2, Min2, SD2)
            _N2 = Convert.ToInt32(N2)
            BgChartReport.SetParameterValue("N2", _N2)
            BgChartReport.SetParameterValue("AVG2", AVG2)
            BgChartReport.SetParameterValue("Max2", Max2)
            BgChartReport.SetParameterValue("Min2", Min2)
            BgChartReport.SetParameterValue("SD2", SD2)

            Dim N3 As String
            Dim AVG3 As String
            Dim Max3 As String
            Dim Min3 As String
            Dim SD3 As String
            data.getBGReportSTData(bDate, eDate, Convert.ToInt16(Slot), Lang, rangeF, _utarget, _ftarget, N3, AVG3, Max3, Min3, SD3)
            _N3 = Convert.ToInt32(N3)
            BgChartReport.SetParameterValue("N3", _N3)
            BgChartReport.SetParameterValue("AVG3", AVG3)
            BgChartReport.SetParameterValue("Max3", Max3)
            BgChartReport.SetParameterValue("Min3", Min3)
            BgChartReport.SetParameterValue("SD3", SD3)

            Dim N4 As String
            Dim AVG4 As String
            Dim Max4 As String
            Dim Min4 As String
            Dim SD4 As String
            data.getBGReportSTData(bDate, eDate, Convert.ToInt16(Slot), Lang, rangeF, 0, _ftarget, N4, AVG4, Max4, Min4, SD4)
            _N4 = Convert.ToInt32(N4)
            BgChartReport.SetParameterValue("N4", _N4)
            BgChartReport.SetParameterValue("AVG4", AVG4)
            BgChartReport.SetParameterValue("Max4", Max4)
            BgChartReport.SetParameterValue("Min4", Min4)
            BgChartReport.SetParameterValue("SD4", SD4)
        Else
            Dim _utarget As Double
            Dim _ftarget As Double

            ' Both limits are read once here and reused for groups 2, 3 and 4.
            _utarget = PublicFunction.getUserTarget_1(UserID, PublicFunction.TargetType.UpperTarget_1)
            _ftarget = PublicFunction.getUserTarget_1(UserID, PublicFunction.TargetType.LowerTarget_1)
            data.getBGReportSTData(bDate, eDate, Convert.ToInt16(Slot), Lang, rangeF, _utarget, 0, N2, AVG2, Max2, Min2, SD2)
            _N2 = Convert.ToInt32(N2)
            BgChartReport.SetParameterValue("N2", _N2)
            BgChartReport.SetParameterValue("AVG2", AVG2)
            BgChartReport.SetParameterValue("Max2", Max2)
            BgChartReport.SetParameterValue("Min2", Min2)
            BgChartReport.SetParameterValue("SD2", SD2)

            Dim N3 As String
            Dim AVG3 As String
            Dim Max3 As String
            Dim Min3 As String
            Dim SD3 As String
            data.getBGReportSTData(bDate, eDate, Convert.ToInt16(Slot), Lang, rangeF, _utarget, _ftarget, N3, AVG3, Max3, Min3, SD3)
            _N3 = Convert.ToInt32(N3)
            BgChartReport.SetParameterValue("N3", _N3)
            BgChartReport.SetParameterValue("AVG3", AVG3)
            BgChartReport.SetParameterValue("Max3", Max3)
            BgChartReport.SetParameterValue("Min3", Min3)
            BgChartReport.SetParameterValue("SD3", SD3)

            Dim N4 As String
            Dim AVG4 As String
            Dim Max4 As String
            Dim Min4 As String
            Dim SD4 As String
            data.getBGReportSTData(bDate, eDate, Convert.ToInt16(Slot), Lang, rangeF, 0, _ftarget, N4, AVG4, Max4, Min4, SD4)
            _N4 = Convert.ToInt32(N4)
            BgChartReport.SetParameterValue("N4", _N4)
            BgChartReport.SetParameterValue("AVG4", AVG4)
            BgChartReport.SetParameterValue("Max4", Max4)
            BgChartReport.SetParameterValue("Min4", Min4)
            BgChartReport.SetParameterValue("SD4", SD4)
        End If

        ' Each percentage is that group's count divided by N1, formatted to two decimals. For
        ' example, N2 = 3 and N1 = 12 gives "25.00%". When N1 is 0, all four are set to "0%"
        ' instead of dividing by zero.
        If _N1 = 0 Then
            BgChartReport.SetParameterValue("P1", "0%")
            BgChartReport.SetParameterValue("P2", "0%")
            BgChartReport.SetParameterValue("P3", "0%")
            BgChartReport.SetParameterValue("P4", "0%")
        Else
            BgChartReport.SetParameterValue("P1", String.Format("{0:0.00%}", Convert.ToDouble(_N1) / Convert.ToDouble(_N1)))
            BgChartReport.SetParameterValue("P2", String.Format("{0:0.00%}", Convert.ToDouble(_N2) / Convert.ToDouble(_N1)))
            BgChartReport.SetParameterValue("P3", String.Format("{0:0.00%}", Convert.ToDouble(_N3) / Convert.ToDouble(_N1)))
            BgChartReport.SetParameterValue("P4", String.Format("{0:0.00%}", Convert.ToDouble(_N4) / Convert.ToDouble(_N1)))
        End If

        '抬頭
        BgChartReport.SetParameterValue("TName", MainForm.Default.rm.GetString("UserProfile_Name"))
        ' Each caption parameter is the resource string for a fixed key, so captions follow the
        ' same resource source as the form labels.
        BgChartReport.SetParameterValue("TBirthday", MainForm.Default.rm.GetString("UserProfile_Birthday"))
        BgChartReport.SetParameterValue("TSex", MainForm.Default.rm.GetString("UserProfile_Sex"))
        BgChartReport.SetParameterValue("THeight", MainForm.Default.rm.GetString("UserProfile_Height"))
        BgChartReport.SetParameterValue("TWeight", MainForm.Default.rm.GetString("UserProfile_Weight"))
        BgChartReport.SetParameterValue("TTarget", MainForm.Default.rm.GetString("UserProfile_BG_Target"))
        BgChartReport.SetParameterValue("TRange", MainForm.Default.rm.GetString("RRange"))

        BgChartReport.SetParameterValue("TNumber", MainForm.Default.rm.GetString("RNumber"))
        BgChartReport.SetParameterValue("TPercent", MainForm.Default.rm.GetString("RPercent"))
        BgChartReport.SetParameterValue("TMax", MainForm.Default.rm.GetString("RMax"))
        BgChartReport.SetParameterValue("TMin", MainForm.Default.rm.GetString("RMin"))
        BgChartReport.SetParameterValue("TAverage", MainForm.Default.rm.GetString("RAVG"))
        BgChartReport.SetParameterValue("TSD", MainForm.Default.rm.GetString("RSD"))

        BgChartReport.SetParameterValue("TAll", MainForm.Default.rm.GetString("RAll"))
        BgChartReport.SetParameterValue("TAboveTarget", MainForm.Default.rm.GetString("RAbove"))
        BgChartReport.SetParameterValue("TWithinTarget", MainForm.Default.rm.GetString("RWithin"))
        BgChartReport.SetParameterValue("TBelowTarget", MainForm.Default.rm.GetString("RBelow"))



        ' The column captions for the reading table are set here; the names TDate, TTime, TSlot,
        ' TValue and TNote are passed exactly as written.
        BgChartReport.SetParameterValue("TDate", MainForm.Default.rm.GetString("BGDataList_DataGridView_Date"))
        BgChartReport.SetParameterValue("TTime", MainForm.Default.rm.GetString("BGDataList_DataGridView_Time"))
        BgChartReport.SetParameterValue("TSlot", MainForm.Default.rm.GetString("BGDataList_DataGridView_Slot"))
        BgChartReport.SetParameterValue("TValue", MainForm.Default.rm.GetString("BGDataList_DataGridView_Value"))
        BgChartReport.SetParameterValue("TNote", MainForm.Default.rm.GetString("Note"))

        ' The print date and time are taken while parameters are set and formatted the same way as
        ' the reading dates.
        BgChartReport.SetParameterValue("NowDate", PublicFunction.transOSDate(Date.Now))
        BgChartReport.SetParameterValue("NowTime", PublicFunction.transOSTime(Date.Now))

        Me.Cursor = Cursors.Default

        ' ShowDialog blocks until the viewer closes. The viewer is then disposed, then the report,
        ' and focus returns to the OK button.
        Dim ReportViewF As New Teldalor.ReportViewForm(BgChartReport)
        ReportViewF.ShowDialog()
        ReportViewF.Dispose()
        BgChartReport.Dispose()
        PB_OK.Focus()
    End Sub

    ''' <summary>
    ''' Entering the button shows the hover image. Press shows the pressed image, and release
    ''' returns to hover because the pointer is still over the button.
    ''' </summary>
    Private Sub PB_OK_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB_OK.MouseEnter
        PB_OK.Image = My.Resources.Button_OK_Move
    End Sub

    Private Sub PB_OK_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB_OK.MouseDown
        PB_OK.Image = My.Resources.Button_OK_Enter
    End Sub

    Private Sub PB_OK_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB_OK.MouseUp
        PB_OK.Image = My.Resources.Button_OK_Move
    End Sub

    Private Sub PB_OK_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB_OK.MouseLeave
        ' Leaving the button restores the normal image, whatever state it was in before.
        PB_OK.Image = My.Resources.Button_OK
    End Sub
End Class
