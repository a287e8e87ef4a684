''' <summary>
''' A Windows form for the BP report. On load it fills a report-name list and the condition
''' controls. When PB_OK is clicked, it reads a date range, a time range and two "all" switches from
''' BpDataCondition1, and getChart draws a scatter chart of the readings and their group averages as
''' PNG-style bytes. Those bytes and a formatted copy of the reading rows go into a two-table
''' DataSet bound to Teldalor.Report.BPReport. The handler then adds profile, target, statistic and
''' label parameters and shows the report modally. Both getChart and the click handler read the same
''' condition controls on their own, so the two copies of that logic must be kept in step.
''' </summary>
Public Class BPPrintReport
    ''' <summary>
    ''' Set once by the constructor. It is the key for every GetData instance and for every profile
    ''' and target lookup in this form.
    ''' </summary>
    Private UserID As String
    ''' <summary>
    ''' Worked out by a field initializer, so it runs during construction, before Load. A later
    ''' change to My.Settings.SLang is not seen by an instance that is already open. It selects the
    ''' language for group-context texts, week-day codes and the report-name list.
    ''' </summary>
    Dim Lang As String = PublicFunction.getGroupContext("en", "Language", My.Settings.SLang)


    ''' <summary>
    ''' The caller must pass the user whose readings and profile the report describes. The value is
    ''' only stored here; nothing is queried until Load or a click.
    ''' </summary>
    Sub New(ByVal user As String)

        ' 此為設計工具所需的呼叫。
        InitializeComponent()

        ' 在 InitializeComponent() 呼叫之後加入任何初始設定。
        UserID = user

    End Sub

    ''' <summary>
    ''' Fills the condition controls, then binds the report-name list. After that it sets the
    ''' tooltip and the two label captions from MainForm.rm, so they follow the resource culture in
    ''' effect when the form opens.
    ''' </summary>
    Private Sub BPPrintReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        '----Creation Condition  用  Start -----
        BpDataCondition1.addComboBoxData()
        ' Supplies the choices whose SelectedValue getChart reads. Values 1, 2 and 3 each pick a
        ' grouping in the Select Case there.
        BpChartGroupComboBox1.addBPChartGroupData()
        Dim langData As New GetData()

        ' Each item shows LI_Context and carries LI_Cde. Only ComboBox1.Text is used later, as the
        ' chart title and the ReportTitle parameter; the code is never read.
        ComboBox1.DataSource = langData.getLanguageItem("BPReportName", Lang)
        ComboBox1.DisplayMember = "LI_Context"
        ComboBox1.ValueMember = "LI_Cde"
        ' Called after the data binding so the tooltip text comes from the same resource manager
        ' as the labels.
        setToolTip()
        Label1.Text = MainForm.rm.GetString("Report_Name")
        Label2.Text = MainForm.rm.GetString("Condition_CharGroup")
        '----Creation Condition  用  Start -----
    End Sub
    ''' <summary>
    ''' Only PB_OK gets a tooltip. Its text is the localized query caption.
    ''' </summary>
    Private Sub setToolTip()
        TT_BPPrintReport.SetToolTip(PB_OK, MainForm.rm.GetString("Button_Query"))
    End Sub
    ''' <summary>
    ''' Builds the chart image for the report. It reads the same filters as PB_OK_Click and picks
    ''' one of three x-axis groupings. It adds one point per reading and one average pair per group,
    ''' fills gaps in the x sequence with zero placeholders, then applies axis and target settings
    ''' and renders to bytes. Any exception shows its message and makes the function return Nothing,
    ''' so the caller still builds the report without an image.
    ''' </summary>
    Private Function getChart() As Byte()
        Try

            '----------AVG 所選的條件--------------------
            Dim ifAllDate As Boolean
            ' ifAllDate is True only when RadioButton1 is checked and ComboBox1 holds 5. Every
            ' other combination gives False.
            If BpDataCondition1.RadioButton1.Checked = True Then
                If (Convert.ToInt32(BpDataCondition1.ComboBox1.SelectedValue)) = 5 Then
                    ifAllDate = True
                Else
                    ifAllDate = False
                End If
            Else
                ifAllDate = False
            End If

            '----------Option 所選的日期--------------------
            Dim dateFrom As DateTime = BpDataCondition1.DTP_BGFrom.Value.Date
            ' Both range ends keep only the date part. Time-of-day filtering is passed separately
            ' through timeFrom and timeTo.
            Dim dateTo As DateTime = BpDataCondition1.DTP_BGTo.Value.Date

            '----------Weekday，開始與結束時間-------------
            Dim ifAllTime As Boolean
            ' ifAllTime is True only when RadioButton3 is checked and ComboBox2 holds 0. Every
            ' other combination gives False.
            If BpDataCondition1.RadioButton3.Checked = True Then
                If (Convert.ToInt32(BpDataCondition1.ComboBox2.SelectedValue)) = 0 Then
                    ifAllTime = True
                Else
                    ifAllTime = False
                End If
            Else
                ifAllTime = False
            End If
            ' Unlike the date bounds, these keep the whole DateTime value from the pickers. The
            ' query receives the time of day as picked, together with whatever date part the
            ' pickers hold.
            Dim timeFrom As DateTime = BpDataCondition1.DateTimePicker1.Value
            Dim timeTo As DateTime = BpDataCondition1.DateTimePicker2.Value


            '----------Creation Chart-----------------
            '----Scatter Chart 
            Dim ScatterPic As New ChartBox.BP_ScatterAVGChart()
            ' Fixed pixel size for the rendered image, whatever the size of the form.
            ScatterPic.Width = 690
            ScatterPic.Height = 480
            ' The y caption joins the localized BP text with the unit name. That name is looked up
            ' in English from My.Settings.SBPUnit, so it matches the BP_Unit report parameter.
            ScatterPic.YLabel = MainForm.rm.GetString("BP") + " (" + PublicFunction.getGroupContext("en", "BPUnit", My.Settings.SBPUnit) + ")"
            ' These colours and legends are set before initializeGraphSheet, so they are already
            ' in place when the sheet is first set up.
            ScatterPic.PicColor = Color.LightBlue
            ScatterPic.Dia_TargetColor = Color.LightGray
            ScatterPic.Sys_TargetColor = Color.PeachPuff
            ScatterPic.Over_TargetColor = Color.PaleGoldenrod
            ScatterPic.SysLegend = MainForm.rm.GetString("DataGridView_Sys")
            ScatterPic.DiaLegend = MainForm.rm.GetString("DataGridView_Dia")
            ScatterPic.SysAVGLegend = MainForm.rm.GetString("RAVG") + "(" + MainForm.rm.GetString("DataGridView_Sys") + ")"
            ScatterPic.DiaAVGLegend = MainForm.rm.GetString("RAVG") + "(" + MainForm.rm.GetString("DataGridView_Dia") + ")"
            ' Called before the title and legend switches below and before any points are added.
            ' Keep new sheet-level settings on the correct side of this call.
            ScatterPic.initializeGraphSheet()

            ScatterPic.ShowLegend = True
            ScatterPic.ShowTitle = True
            ScatterPic.TitleHeight = 28
            ScatterPic.TitleBackColor = Color.Black
            ScatterPic.TitleFontColor = Color.White
            ScatterPic.TitleFontSize = 14
            ' The chart title is the visible text of the report-name list, the same string later
            ' passed as ReportTitle.
            ScatterPic.Title = ComboBox1.Text

            ' Replaces the LightBlue set earlier. LightBlue is only in effect while
            ' initializeGraphSheet runs; DrawGraph works with White.
            ScatterPic.PicColor = Color.White
            ScatterPic.ChartColor = Color.MintCream

            '----Set scatter data
            Dim sdata As New GetData(UserID)
            ' Reset for every reading from that reading's MR_MProjCode. It is then handed to
            ' chFormValue_BP, so each value is formatted by its own row's rounding rule and not by
            ' the previous one.
            Dim roundStatus As Boolean = True

            ' The grouping value picks which GetData.ChartGroup the queries use and how the XAis
            ' column is read. In the week case it is a week-day name, in the time case an integer,
            ' and in the date case a date. Any value other than 1, 2 or 3 matches no case, so the
            ' chart is drawn with no points and no x label.
            Select Case Convert.ToInt32(BpChartGroupComboBox1.ComboBox1.SelectedValue)
                Case 3
                    ScatterPic.XLabel = PublicFunction.getGroupContext(Lang, "BPChartGroup", 3)
                    ' The readings come back with an XAis column holding the localized week-day
                    ' name. Gap filling works on the numeric code behind that name.
                    Dim ScatterData1 As DataTable = sdata.getBPChartScatterData1(GetData.ChartGroup.MWeek, Lang, dateFrom, dateTo, timeFrom, timeTo, ifAllDate, ifAllTime)
                    Dim ScatterRow As Integer
                    For ScatterRow = 0 To ScatterData1.Rows.Count - 1
                        Dim pointName As String

                        ' Turns both names back into WeekDayName codes and fills only when the
                        ' step is more than 1. Several readings in the same day give a step of 0
                        ' and add nothing. A step that goes down (a later code lower than the
                        ' earlier one) also adds nothing.
                        If ScatterRow > 0 AndAlso (PublicFunction.getGroupCde(Lang, "WeekDayName", ScatterData1.Rows(ScatterRow)("XAis").ToString()) - PublicFunction.getGroupCde(Lang, "WeekDayName", ScatterData1.Rows(ScatterRow - 1)("XAis").ToString())) > 1 Then
                            ' Example: the previous row maps to code 2 and this row to code 5. The
                            ' step is 3, so dayDiff is 2 and placeholders are added for codes 3
                            ' and 4.
                            Dim dayDiff As Integer = PublicFunction.getGroupCde(Lang, "WeekDayName", ScatterData1.Rows(ScatterRow)("XAis").ToString()) - PublicFunction.getGroupCde(Lang, "WeekDayName", ScatterData1.Rows(ScatterRow - 1)("XAis").ToString()) - 1

                            For I = 1 To dayDiff
                                ' Each missing code is turned back into its localized name so the
                                ' empty slot gets a proper x label.
                                Dim xName As String = PublicFunction.getGroupContext(Lang, "WeekDayName", (PublicFunction.getGroupCde(Lang, "WeekDayName", ScatterData1.Rows(ScatterRow - 1)("XAis").ToString()) + I))

                                ' A placeholder has an empty point name and zero for both values.
                                ' It holds a place on the axis without standing for a reading.
                                ScatterPic.AddPoint(xName, "", 0, 0)
                            Next
                        End If
                        ' The hover name joins the formatted date and time of the reading.
                        ' Placeholders leave it empty.
                        pointName = PublicFunction.transOSDate(ScatterData1.Rows(ScatterRow)("MR_Date")) + " " + PublicFunction.transOSTime(ScatterData1.Rows(ScatterRow)("MR_Time"))
                        roundStatus = PublicFunction.getRoundStatus(ScatterData1.Rows(ScatterRow)("MR_MProjCode").ToString)
                        ' Both values go through chFormValue_BP and then Round4To5 before
                        ' plotting. The averages below get the same treatment so the two series
                        ' line up on the scale.
                        ScatterPic.AddPoint(ScatterData1.Rows(ScatterRow)("XAis").ToString, pointName, _
                                                PublicFunction.Round4To5(PublicFunction.chFormValue_BP(Convert.ToSingle(ScatterData1.Rows(ScatterRow)("MR_Value1")), roundStatus)), _
                                                PublicFunction.Round4To5(PublicFunction.chFormValue_BP(Convert.ToSingle(ScatterData1.Rows(ScatterRow)("MR_Value2")), roundStatus)))
                    Next


                    ' The averages are fetched with exactly the same filters as the readings. The
                    ' lookup below finds each average's rounding flag by matching XAis against
                    ' ScatterData1, so both queries must use the same XAis values.
                    Dim ScatterAvgData1 As DataTable = sdata.getBPChartScatterAVGData1(GetData.ChartGroup.MWeek, Lang, dateFrom, dateTo, timeFrom, timeTo, ifAllDate, ifAllTime)
                    For ScatterRow = 0 To ScatterAvgData1.Rows.Count - 1
                        ' Uses the same step rule as the readings loop. AddAVGPoint takes no x
                        ' label, so one zero pair is added for each missing code in the averages'
                        ' own sequence.
                        If ScatterRow > 0 AndAlso (PublicFunction.getGroupCde(Lang, "WeekDayName", ScatterAvgData1.Rows(ScatterRow)("XAis").ToString()) - PublicFunction.getGroupCde(Lang, "WeekDayName", ScatterAvgData1.Rows(ScatterRow - 1)("XAis").ToString())) > 1 Then
                            Dim dayDiff As Integer = PublicFunction.getGroupCde(Lang, "WeekDayName", ScatterAvgData1.Rows(ScatterRow)("XAis").ToString()) - PublicFunction.getGroupCde(Lang, "WeekDayName", ScatterAvgData1.Rows(ScatterRow - 1)("XAis").ToString()) - 1

                            For I = 1 To dayDiff
                                ScatterPic.AddAVGPoint(0, 0)
                            Next
                        End If
                        ' An average takes the rounding flag of the first reading in its own group.
                        roundStatus = PublicFunction.getRoundStatus(ScatterData1.Rows.Cast(Of DataRow)().First(Function(r) r("XAis").Equals(ScatterAvgData1.Rows(ScatterRow)("XAis")))("MR_MProjCode").ToString)
                        ' Plots MR_Avg and MR_Avg2 as one average pair after the same conversion
                        ' and rounding used for the readings.
                        ScatterPic.AddAVGPoint(PublicFunction.Round4To5(PublicFunction.chFormValue_BP(Convert.ToSingle(ScatterAvgData1.Rows(ScatterRow)("MR_Avg")), roundStatus)), PublicFunction.Round4To5(PublicFunction.chFormValue_BP(Convert.ToSingle(ScatterAvgData1.Rows(ScatterRow)("MR_Avg2")), roundStatus)))
                    Next
                ' Time grouping. XAis is read as an integer, and gaps are found by plain
                ' subtraction.
                Case 2

                    ScatterPic.XLabel = PublicFunction.getGroupContext(Lang, "BPChartGroup", 2)
                    Dim ScatterData1 As DataTable = sdata.getBPChartScatterData1(GetData.ChartGroup.MTime, Lang, dateFrom, dateTo, timeFrom, timeTo, ifAllDate, ifAllTime)
                    Dim ScatterRow As Integer = 0
                    ' A While loop with a manual counter that does the same work as the For loops
                    ' in the other cases. ScatterRow must be incremented at the bottom, and it is
                    ' set back to zero before the averages loop.
                    While ScatterRow <= ScatterData1.Rows.Count - 1
                        Dim pointName As String
                        ' Example: the previous XAis is 8 and this one is 11. The step is 3, so
                        ' dayDiff is 2 and placeholders labelled "9" and "10" are added. Equal
                        ' values add nothing.
                        If ScatterRow > 0 AndAlso (Convert.ToInt32(ScatterData1.Rows(ScatterRow)("XAis")) - Convert.ToInt32(ScatterData1.Rows(ScatterRow - 1)("XAis"))) > 1 Then
                            Dim dayDiff As Integer = Convert.ToInt32(ScatterData1.Rows(ScatterRow)("XAis")) - Convert.ToInt32(ScatterData1.Rows(ScatterRow - 1)("XAis")) - 1
                            For I = 1 To dayDiff
                                ' The placeholder label is the previous integer plus I, as text.
                                ' It has no leading zeros, because it is built from the integer
                                ' and not from the row's own text.
                                ScatterPic.AddPoint(Convert.ToString(Convert.ToInt32(ScatterData1.Rows(ScatterRow - 1)("XAis")) + I), "", 0, 0)
                            Next
                        End If
                        pointName = PublicFunction.transOSDate(ScatterData1.Rows(ScatterRow)("MR_Date")) + " " + PublicFunction.transOSTime(ScatterData1.Rows(ScatterRow)("MR_Time"))
                        roundStatus = PublicFunction.getRoundStatus(ScatterData1.Rows(ScatterRow)("MR_MProjCode").ToString)
                        ScatterPic.AddPoint(ScatterData1.Rows(ScatterRow)("XAis").ToString, pointName, _
                                                PublicFunction.Round4To5(PublicFunction.chFormValue_BP(Convert.ToSingle(ScatterData1.Rows(ScatterRow)("MR_Value1")), roundStatus)), _
                                                PublicFunction.Round4To5(PublicFunction.chFormValue_BP(Convert.ToSingle(ScatterData1.Rows(ScatterRow)("MR_Value2")), roundStatus)))
                        ScatterRow += 1
                    End While

                    ' Same filters as the readings query, so the First lookup below can find a
                    ' reading for each average group.
                    Dim ScatterAvgData1 As DataTable = sdata.getBPChartScatterAVGData1(GetData.ChartGroup.MTime, Lang, dateFrom, dateTo, timeFrom, timeTo, ifAllDate, ifAllTime)
                    ScatterRow = 0
                    While ScatterRow <= ScatterAvgData1.Rows.Count - 1
                        If ScatterRow > 0 AndAlso (Convert.ToInt32(ScatterAvgData1.Rows(ScatterRow)("XAis")) - Convert.ToInt32(ScatterAvgData1.Rows(ScatterRow - 1)("XAis"))) > 1 Then
                            Dim dayDiff As Integer = Convert.ToInt32(ScatterAvgData1.Rows(ScatterRow)("XAis")) - Convert.ToInt32(ScatterAvgData1.Rows(ScatterRow - 1)("XAis")) - 1
                            For I = 1 To dayDiff
                                ScatterPic.AddAVGPoint(0, 0)
                            Next
                        End If

                        ' First throws when no reading has an equal XAis. The throw ends up in the
                        ' Catch, which shows a message, and the chart is then lost.
                        roundStatus = PublicFunction.getRoundStatus(ScatterData1.Rows.Cast(Of DataRow)().First(Function(r) r("XAis").Equals(ScatterAvgData1.Rows(ScatterRow)("XAis")))("MR_MProjCode").ToString)
                        ScatterPic.AddAVGPoint(PublicFunction.Round4To5(PublicFunction.chFormValue_BP(Convert.ToSingle(ScatterAvgData1.Rows(ScatterRow)("MR_Avg")), roundStatus)), PublicFunction.Round4To5(PublicFunction.chFormValue_BP(Convert.ToSingle(ScatterAvgData1.Rows(ScatterRow)("MR_Avg2")), roundStatus)))
                        ScatterRow += 1
                    End While
                ' Date grouping. XAis is parsed as a date, and gaps are counted in whole days with
                ' DateDiff.
                Case 1

                    ScatterPic.XLabel = PublicFunction.getGroupContext(Lang, "BPChartGroup", 1)
                    Dim ScatterData1 As DataTable = sdata.getBPChartScatterData1(GetData.ChartGroup.MDate, Lang, dateFrom, dateTo, timeFrom, timeTo, ifAllDate, ifAllTime)
                    Dim ScatterRow As Integer

                    For ScatterRow = 0 To ScatterData1.Rows.Count - 1
                        Dim pointName As String
                        ' DateDiff in days counts calendar-day boundaries between the two dates.
                        ' Rows on the same or the next day add no placeholder.
                        If ScatterRow > 0 AndAlso DateDiff(DateInterval.Day, Convert.ToDateTime(ScatterData1.Rows(ScatterRow - 1)("XAis")), Convert.ToDateTime(ScatterData1.Rows(ScatterRow)("XAis"))) > 1 Then
                            ' Example: the previous row falls on day D and this one on D+3. The
                            ' step is 3, so dayDiff is 2 and empty points are added for D+1 and
                            ' D+2.
                            Dim dayDiff As Long = DateDiff(DateInterval.Day, Convert.ToDateTime(ScatterData1.Rows(ScatterRow - 1)("XAis")), Convert.ToDateTime(ScatterData1.Rows(ScatterRow)("XAis"))) - 1
                            For I = 1 To dayDiff
                                ScatterPic.AddPoint(PublicFunction.transOSDate(DateAdd(DateInterval.Day, I, Convert.ToDateTime(ScatterData1.Rows(ScatterRow - 1)("XAis")))), "", 0, 0)
                            Next
                        End If
                        pointName = PublicFunction.transOSDate(ScatterData1.Rows(ScatterRow)("MR_Date")) + " " + PublicFunction.transOSTime(ScatterData1.Rows(ScatterRow)("MR_Time"))
                        roundStatus = PublicFunction.getRoundStatus(ScatterData1.Rows(ScatterRow)("MR_MProjCode").ToString)
                        ' In this case the x label is XAis passed through transOSDate, where the
                        ' other cases use XAis as plain text. That keeps real and placeholder
                        ' labels in the same date format.
                        ScatterPic.AddPoint(PublicFunction.transOSDate(ScatterData1.Rows(ScatterRow)("XAis")), pointName, _
                                                PublicFunction.Round4To5(PublicFunction.chFormValue_BP(Convert.ToSingle(ScatterData1.Rows(ScatterRow)("MR_Value1")), roundStatus)), _
                                                PublicFunction.Round4To5(PublicFunction.chFormValue_BP(Convert.ToSingle(ScatterData1.Rows(ScatterRow)("MR_Value2")), roundStatus)))
                    Next

                    ' Same filters as the readings above. Date gaps among the averages are
                    ' measured with the same DateDiff rule.
                    Dim ScatterAvgData1 As DataTable = sdata.getBPChartScatterAVGData1(GetData.ChartGroup.MDate, Lang, dateFrom, dateTo, timeFrom, timeTo, ifAllDate, ifAllTime)
                    For ScatterRow = 0 To ScatterAvgData1.Rows.Count - 1
                        If ScatterRow > 0 AndAlso DateDiff(DateInterval.Day, Convert.ToDateTime(ScatterAvgData1.Rows(ScatterRow - 1)("XAis")), Convert.ToDateTime(ScatterAvgData1.Rows(ScatterRow)("XAis"))) > 1 Then
                            Dim dayDiff As Long = DateDiff(DateInterval.Day, Convert.ToDateTime(ScatterAvgData1.Rows(ScatterRow - 1)("XAis")), Convert.ToDateTime(ScatterAvgData1.Rows(ScatterRow)("XAis"))) - 1
                            For I = 1 To dayDiff
                                ScatterPic.AddAVGPoint(0, 0)
                            Next
                        End If

                        roundStatus = PublicFunction.getRoundStatus(ScatterData1.Rows.Cast(Of DataRow)().First(Function(r) r("XAis").Equals(ScatterAvgData1.Rows(ScatterRow)("XAis")))("MR_MProjCode").ToString)
                        ScatterPic.AddAVGPoint(PublicFunction.Round4To5(PublicFunction.chFormValue_BP(Convert.ToSingle(ScatterAvgData1.Rows(ScatterRow)("MR_Avg")), roundStatus)), _
                                               PublicFunction.Round4To5(PublicFunction.chFormValue_BP(Convert.ToSingle(ScatterAvgData1.Rows(ScatterRow)("MR_Avg2")), roundStatus)))
                    Next

            End Select
            ' Sets the axis step and the top division from the BP unit setting, with different
            ' values for setting 1 and setting 2. Any other setting value leaves the chart's own
            ' defaults in place.
            If My.Settings.SBPUnit = 1 Then
                ScatterPic.YUnitLabel = 20
                ScatterPic.MaxyDivInteger = 1
            ElseIf My.Settings.SBPUnit = 2 Then
                ScatterPic.YUnitLabel = 20
                ScatterPic.MaxyDivInteger = 7.5
            End If

            ' The four target bands are read per user and pass through chFormValue_BP like the
            ' plotted values, so the bands and the points use the same conversion.
            ScatterPic.Sys_UTarget = PublicFunction.chFormValue_BP(PublicFunction.getUserTarget(UserID, PublicFunction.TargetType.UpperSysTarget))
            ScatterPic.Sys_LTarget = PublicFunction.chFormValue_BP(PublicFunction.getUserTarget(UserID, PublicFunction.TargetType.LowerSysTarget))
            ScatterPic.Dia_UTarget = PublicFunction.chFormValue_BP(PublicFunction.getUserTarget(UserID, PublicFunction.TargetType.UpperDiaTarget))
            ScatterPic.Dia_LTarget = PublicFunction.chFormValue_BP(PublicFunction.getUserTarget(UserID, PublicFunction.TargetType.LowerDiaTarget))

            ' Drawing happens only after all points, averages, axis values and targets are set.
            ' Changes made after this call are not in the image.
            ScatterPic.DrawGraph()

            ' saveGraph hands back the rendered image as a byte array. Only this array leaves the
            ' function; the chart object is released here.
            Dim chartImage() As Byte = ScatterPic.saveGraph()
            ScatterPic = Nothing

            Return chartImage

        Catch ex As Exception
            ' Every failure in building the chart, from the queries, the conversions or the First
            ' lookups, ends up here. The user sees the message and the caller gets Nothing in
            ' place of an image.
            MessageBox.Show(ex.Message)
            Return Nothing
        End Try


    End Function

    ''' <summary>
    ''' Builds the whole report in a fixed order. First come the chart bytes, then the reading
    ''' table, then the profile and target parameters, the statistics and the caption texts. The
    ''' report is shown modally at the end. The wait cursor covers the data work and is cleared just
    ''' before the viewer opens.
    ''' </summary>
    Private Sub PB_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB_OK.Click

        ' Moves focus onto a label inside the condition control before any condition value is read
        ' below.
        BpDataCondition1.Label4.Focus()
        Cursor = Cursors.WaitCursor

        ' Table 0 is "Images" and table 1 is "DataResult". The later code uses these index
        ' positions, so the Add order must stay the same.
        Dim ds As New DataSet
        'Add Report Images Table
        ds.Tables.Add("Images")
        ' A byte-array column, so the report can bind the chart bytes as an image field.
        ds.Tables(0).Columns.Add("img", Type.GetType("System.Byte[]"))
        Dim imageRow As DataRow = ds.Tables(0).NewRow
        ' getChart draws using the current condition controls. If it fails, this cell gets what
        ' the Catch there returns.
        imageRow.Item(0) = getChart()
        ds.Tables(0).Rows.Add(imageRow)

        ' These columns are filled by index from getBPReportData. Their order must match the
        ' query's column order: date, time, value 1, value 2, value 3, note, project code.
        ds.Tables.Add("DataResult")
        ds.Tables(1).Columns.Add("MR_Date", Type.GetType("System.String"))
        ds.Tables(1).Columns.Add("MR_Time", Type.GetType("System.String"))
        ds.Tables(1).Columns.Add("MR_Value1", Type.GetType("System.String"))
        ds.Tables(1).Columns.Add("MR_Value2", Type.GetType("System.String"))
        ' MR_Value3 is the only numeric column; the others hold text because the formatted strings
        ' are stored in them.
        ds.Tables(1).Columns.Add("MR_Value3", Type.GetType("System.Int32"))
        ds.Tables(1).Columns.Add("MR_Note", Type.GetType("System.String"))
        ds.Tables(1).Columns.Add("MR_MProjCode", Type.GetType("System.String"))

        '-----------Get Data ---------'
        Dim data As New GetData(UserID)

        ' A copy of the filter logic in getChart: all dates when RadioButton1 is checked and
        ' ComboBox1 is 5. It must stay the same as that copy, or the chart and the table would
        ' cover different data.
        Dim ifAllDate As Boolean
        If BpDataCondition1.RadioButton1.Checked = True Then
            If (Convert.ToInt32(BpDataCondition1.ComboBox1.SelectedValue)) = 5 Then
                ifAllDate = True
            Else
                ifAllDate = False
            End If
        Else
            ifAllDate = False
        End If

        '----------Option 所選的日期--------------------
        Dim dateFrom As DateTime = BpDataCondition1.DTP_BGFrom.Value.Date
        Dim dateTo As DateTime = BpDataCondition1.DTP_BGTo.Value.Date

        '----------Weekday，開始與結束時間-------------
        Dim ifAllTime As Boolean
        ' A copy of getChart's all-time rule: RadioButton3 is checked and ComboBox2 is 0.
        If BpDataCondition1.RadioButton3.Checked = True Then
            If (Convert.ToInt32(BpDataCondition1.ComboBox2.SelectedValue)) = 0 Then
                ifAllTime = True
            Else
                ifAllTime = False
            End If
        Else
            ifAllTime = False
        End If
        ' As in getChart, the full picker values are passed, time of day included.
        Dim timeFrom As DateTime = BpDataCondition1.DateTimePicker1.Value
        Dim timeTo As DateTime = BpDataCondition1.DateTimePicker2.Value
        '-----------Get Data End  ---------'

        '-----------Fill in Data Table ---------'
        Dim PrintData As DataTable = data.getBPReportData(dateFrom, dateTo, timeFrom, timeTo, ifAllDate, ifAllTime)
        Dim rowIndex As Integer
        ' Each result row is copied one column at a time by position, then its values, date and
        ' time are reformatted in place before the row is added.
        For rowIndex = 0 To PrintData.Rows.Count - 1
            Dim resultRow As DataRow = ds.Tables(1).NewRow
            Dim col As Integer
            ' The copy is by index, so the query must not return more columns than the seven
            ' defined above.
            For col = 0 To PrintData.Columns.Count - 1
                resultRow.Item(col) = PrintData.Rows(rowIndex).Item(col)
            Next
            ' Uses index 6 (MR_MProjCode) to pick the rounding rule for this row. That is why the
            ' project code is copied in before the values are converted.
            resultRow.Item(2) = PublicFunction.chFormValue_BP(Convert.ToSingle(resultRow.Item(2)), PublicFunction.getRoundStatus(resultRow.Item(6).ToString))
            resultRow.Item(3) = PublicFunction.chFormValue_BP(Convert.ToSingle(resultRow.Item(3)), PublicFunction.getRoundStatus(resultRow.Item(6).ToString))
            ' The date and time are turned into display text only after the copy, since the raw
            ' values come from the query row.
            resultRow.Item(0) = PublicFunction.transOSDate(resultRow.Item(0))
            resultRow.Item(1) = PublicFunction.transOSTime(resultRow.Item(1))
            ds.Tables(1).Rows.Add(resultRow)
        Next

        '-----------Fill END in Data Table ---------'

        '-----------Display Report ---------'
        Dim BpChartReport As New Teldalor.Report.BPReport()
        ' The report reads both tables from this DataSet by their names.
        BpChartReport.SetDataSource(ds)
        ' Every SetParameterValue name must match a parameter defined in BPReport, with the same
        ' spelling.
        BpChartReport.SetParameterValue("ReportTitle", ComboBox1.Text)

        'Fill Info Table
        BpChartReport.SetParameterValue("UserName", PublicFunction.getUserData(UserID, PublicFunction.UserDataType.Name))
        ' The stored birthday is passed through transOSDate, the same date formatting used for the
        ' reading rows.
        BpChartReport.SetParameterValue("Birthday", PublicFunction.transOSDate(PublicFunction.getUserData(UserID, PublicFunction.UserDataType.Birthdat)))
        BpChartReport.SetParameterValue("Sex", PublicFunction.getUserData(UserID, PublicFunction.UserDataType.Sex))

        ' Setting 1 sends one rounded height and its unit name, looked up in English. Setting 2
        ' builds the text from Height1 and Height2 with the resource strings for the two units.
        ' Any other value leaves Height unset.
        If My.Settings.SHeightUnit = 1 Then
            BpChartReport.SetParameterValue("Height", PublicFunction.Round4To5(Convert.ToSingle(PublicFunction.getUserData(UserID, PublicFunction.UserDataType.Height))).ToString + " " + PublicFunction.getGroupContext("en", "HeightUnit", My.Settings.SHeightUnit))
        ElseIf My.Settings.SHeightUnit = 2 Then
            BpChartReport.SetParameterValue("Height", PublicFunction.Round4To5(Convert.ToSingle(PublicFunction.getUserData(UserID, PublicFunction.UserDataType.Height1))).ToString + MainForm.rm.GetString("UserProfile_feet") + PublicFunction.Round4To5(Convert.ToSingle(PublicFunction.getUserData(UserID, PublicFunction.UserDataType.Height2))).ToString + MainForm.rm.GetString("UserProfile_inch"))
        End If
        ' The weight unit name is looked up in Lang, while the height and BP unit names are looked
        ' up in English.
        BpChartReport.SetParameterValue("Weight", PublicFunction.Round4To5(PublicFunction.chFormValue_Weight(Convert.ToSingle(PublicFunction.getUserData(UserID, PublicFunction.UserDataType.Weight)))).ToString + " " + PublicFunction.getGroupContext(Lang, "WeightUnit", My.Settings.SWeightUnit))
        ' In BP unit setting 1 the targets pass through chFormValue_BP. In every other setting
        ' they come straight from getUserTargetFloat as text.
        If My.Settings.SBPUnit = 1 Then
            BpChartReport.SetParameterValue("Sys_LTraget", PublicFunction.chFormValue_BP(PublicFunction.getUserTarget(UserID, PublicFunction.TargetType.UpperSysTarget)).ToString)
            BpChartReport.SetParameterValue("Sys_UTraget", PublicFunction.chFormValue_BP(PublicFunction.getUserTarget(UserID, PublicFunction.TargetType.LowerSysTarget)).ToString)
            BpChartReport.SetParameterValue("Dia_LTraget", PublicFunction.chFormValue_BP(PublicFunction.getUserTarget(UserID, PublicFunction.TargetType.UpperDiaTarget)).ToString)
            BpChartReport.SetParameterValue("Dia_UTraget", PublicFunction.chFormValue_BP(PublicFunction.getUserTarget(UserID, PublicFunction.TargetType.LowerDiaTarget)).ToString)
        Else
            BpChartReport.SetParameterValue("Sys_LTraget", PublicFunction.getUserTargetFloat(UserID, PublicFunction.TargetType.UpperSysTarget).ToString)
            BpChartReport.SetParameterValue("Sys_UTraget", PublicFunction.getUserTargetFloat(UserID, PublicFunction.TargetType.LowerSysTarget).ToString)
            BpChartReport.SetParameterValue("Dia_LTraget", PublicFunction.getUserTargetFloat(UserID, PublicFunction.TargetType.UpperDiaTarget).ToString)
            BpChartReport.SetParameterValue("Dia_UTraget", PublicFunction.getUserTargetFloat(UserID, PublicFunction.TargetType.LowerDiaTarget).ToString)
        End If

        ' The unit name is looked up in English, the same way the chart's y caption does it.
        ' BP_UnitType passes the raw setting number so the report can tell the units apart.
        BpChartReport.SetParameterValue("BP_Unit", PublicFunction.getGroupContext("en", "BPUnit", My.Settings.SBPUnit))
        BpChartReport.SetParameterValue("BP_UnitType", My.Settings.SBPUnit)




        ' Fill the statistics
        If My.Settings.SBPUnit = 1 Then
            ' The systolic targets used as thresholds for the statistics queries. The diastolic
            ' ones replace them further down, before the diastolic calls.
            Dim upperTarget As Double = CDec(PublicFunction.chFormValue_BP(PublicFunction.getUserTarget(UserID, PublicFunction.TargetType.UpperSysTarget)))
            Dim lowerTarget As Double = CDec(PublicFunction.chFormValue_BP(PublicFunction.getUserTarget(UserID, PublicFunction.TargetType.LowerSysTarget)))
            ' getBPReportData fills these five strings by reference on each call. Every call
            ' overwrites the values before they are parsed.
            Dim NN As String, NAVG As String, NMax As String, NMin As String, NSD As String

            '-----------Range Start

            data.getBPReportData(dateFrom, dateTo, timeFrom, timeTo, ifAllDate, ifAllTime, 0, 0, 1, NN, NAVG, NMax, NMin, NSD)
            ' The statistics arrive as text and are parsed with the invariant culture, so a dot is
            ' expected as the decimal mark whatever the user's locale. Text that is not numeric
            ' makes Single.Parse throw, and this handler has no Try.
            BpChartReport.SetParameterValue("S_N1", Single.Parse(NN, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("S_AVG1", Single.Parse(NAVG, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("S_Max1", Single.Parse(NMax, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("S_Min1", Single.Parse(NMin, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("S_SD1", Single.Parse(NSD, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))

            ' The four calls for one kind differ only in their thresholds: neither, upper only,
            ' both, then lower only. Their results fill parameter sets 1 to 4 in that order.
            data.getBPReportData(dateFrom, dateTo, timeFrom, timeTo, ifAllDate, ifAllTime, upperTarget, 0, 1, NN, NAVG, NMax, NMin, NSD)
            BpChartReport.SetParameterValue("S_N2", Single.Parse(NN, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("S_AVG2", Single.Parse(NAVG, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("S_Max2", Single.Parse(NMax, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("S_Min2", Single.Parse(NMin, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("S_SD2", Single.Parse(NSD, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))

            ' Both thresholds are given, and the results fill set 3.
            data.getBPReportData(dateFrom, dateTo, timeFrom, timeTo, ifAllDate, ifAllTime, upperTarget, lowerTarget, 1, NN, NAVG, NMax, NMin, NSD)
            BpChartReport.SetParameterValue("S_N3", Single.Parse(NN, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("S_AVG3", Single.Parse(NAVG, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("S_Max3", Single.Parse(NMax, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("S_Min3", Single.Parse(NMin, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("S_SD3", Single.Parse(NSD, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))

            ' Only the lower threshold is given, and the results fill set 4.
            data.getBPReportData(dateFrom, dateTo, timeFrom, timeTo, ifAllDate, ifAllTime, 0, lowerTarget, 1, NN, NAVG, NMax, NMin, NSD)
            BpChartReport.SetParameterValue("S_N4", Single.Parse(NN, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("S_AVG4", Single.Parse(NAVG, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("S_Max4", Single.Parse(NMax, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("S_Min4", Single.Parse(NMin, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("S_SD4", Single.Parse(NSD, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))

            ' Switches the thresholds to the diastolic targets before the kind-2 calls. The
            ' systolic values are not needed after this point.
            upperTarget = PublicFunction.chFormValue_BP(PublicFunction.getUserTarget(UserID, PublicFunction.TargetType.UpperDiaTarget))
            lowerTarget = PublicFunction.chFormValue_BP(PublicFunction.getUserTarget(UserID, PublicFunction.TargetType.LowerDiaTarget))

            ' Kind 2 fills the D_ parameters, with the same four threshold patterns used for kind
            ' 1.
            data.getBPReportData(dateFrom, dateTo, timeFrom, timeTo, ifAllDate, ifAllTime, 0, 0, 2, NN, NAVG, NMax, NMin, NSD)
            BpChartReport.SetParameterValue("D_N1", Single.Parse(NN, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("D_AVG1", Single.Parse(NAVG, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("D_Max1", Single.Parse(NMax, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("D_Min1", Single.Parse(NMin, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("D_SD1", Single.Parse(NSD, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))

            data.getBPReportData(dateFrom, dateTo, timeFrom, timeTo, ifAllDate, ifAllTime, upperTarget, 0, 2, NN, NAVG, NMax, NMin, NSD)
            BpChartReport.SetParameterValue("D_N2", Single.Parse(NN, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("D_AVG2", Single.Parse(NAVG, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("D_Max2", Single.Parse(NMax, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("D_Min2", Single.Parse(NMin, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("D_SD2", Single.Parse(NSD, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))

            data.getBPReportData(dateFrom, dateTo, timeFrom, timeTo, ifAllDate, ifAllTime, upperTarget, lowerTarget, 2, NN, NAVG, NMax, NMin, NSD)
            BpChartReport.SetParameterValue("D_N3", Single.Parse(NN, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("D_AVG3", Single.Parse(NAVG, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("D_Max3", Single.Parse(NMax, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("D_Min3", Single.Parse(NMin, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("D_SD3", Single.Parse(NSD, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))

            data.getBPReportData(dateFrom, dateTo, timeFrom, timeTo, ifAllDate, ifAllTime, 0, lowerTarget, 2, NN, NAVG, NMax, NMin, NSD)
            BpChartReport.SetParameterValue("D_N4", Single.Parse(NN, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("D_AVG4", Single.Parse(NAVG, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("D_Max4", Single.Parse(NMax, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("D_Min4", Single.Parse(NMin, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("D_SD4", Single.Parse(NSD, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))

            ' Kind 3 is queried once without thresholds and fills the single H_ set.
            data.getBPReportData(dateFrom, dateTo, timeFrom, timeTo, ifAllDate, ifAllTime, 0, 0, 3, NN, NAVG, NMax, NMin, NSD)
            BpChartReport.SetParameterValue("H_N", Single.Parse(NN, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("H_AVG", Single.Parse(NAVG, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("H_Max", Single.Parse(NMax, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("H_Min", Single.Parse(NMin, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("H_SD", Single.Parse(NSD, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
        Else
            ' The branch for any BP unit other than 1. The targets come from getUserTargetFloat
            ' without chFormValue_BP. The calls and parameter names match the branch above.
            Dim upperTarget As Double = CDec(PublicFunction.getUserTargetFloat(UserID, PublicFunction.TargetType.UpperSysTarget))
            Dim lowerTarget As Double = CDec(PublicFunction.getUserTargetFloat(UserID, PublicFunction.TargetType.LowerSysTarget))
            Dim NN As String, NAVG As String, NMax As String, NMin As String, NSD As String

            '-----------Range Start

            data.getBPReportData(dateFrom, dateTo, timeFrom, timeTo, ifAllDate, ifAllTime, 0, 0, 1, NN, NAVG, NMax, NMin, NSD)
            BpChartReport.SetParameterValue("S_N1", Single.Parse(NN, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("S_AVG1", Single.Parse(NAVG, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("S_Max1", Single.Parse(NMax, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("S_Min1", Single.Parse(NMin, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("S_SD1", Single.Parse(NSD, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))

            data.getBPReportData(dateFrom, dateTo, timeFrom, timeTo, ifAllDate, ifAllTime, upperTarget, 0, 1, NN, NAVG, NMax, NMin, NSD)
            BpChartReport.SetParameterValue("S_N2", Single.Parse(NN, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("S_AVG2", Single.Parse(NAVG, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("S_Max2", Single.Parse(NMax, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("S_Min2", Single.Parse(NMin, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("S_SD2", Single.Parse(NSD, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))

            data.getBPReportData(dateFrom, dateTo, timeFrom, timeTo, ifAllDate, ifAllTime, upperTarget, lowerTarget, 1, NN, NAVG, NMax, NMin, NSD)
            BpChartReport.SetParameterValue("S_N3", Single.Parse(NN, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("S_AVG3", Single.Parse(NAVG, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("S_Max3", Single.Parse(NMax, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("S_Min3", Single.Parse(NMin, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("S_SD3", Single.Parse(NSD, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))

            data.getBPReportData(dateFrom, dateTo, timeFrom, timeTo, ifAllDate, ifAllTime, 0, lowerTarget, 1, NN, NAVG, NMax, NMin, NSD)
            BpChartReport.SetParameterValue("S_N4", Single.Parse(NN, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("S_AVG4", Single.Parse(NAVG, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("S_Max4", Single.Parse(NMax, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("S_Min4", Single.Parse(NMin, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("S_SD4", Single.Parse(NSD, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))

            '-----------Range END

            upperTarget = CDec(PublicFunction.getUserTargetFloat(UserID, PublicFunction.TargetType.UpperDiaTarget))
            ' The diastolic thresholds for the kind-2 calls below.
            lowerTarget = CDec(PublicFunction.getUserTargetFloat(UserID, PublicFunction.TargetType.LowerDiaTarget))

            data.getBPReportData(dateFrom, dateTo, timeFrom, timeTo, ifAllDate, ifAllTime, 0, 0, 2, NN, NAVG, NMax, NMin, NSD)
            BpChartReport.SetParameterValue("D_N1", Single.Parse(NN, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("D_AVG1", Single.Parse(NAVG, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("D_Max1", Single.Parse(NMax, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("D_Min1", Single.Parse(NMin, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("D_SD1", Single.Parse(NSD, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))

            data.getBPReportData(dateFrom, dateTo, timeFrom, timeTo, ifAllDate, ifAllTime, upperTarget, 0, 2, NN, NAVG, NMax, NMin, NSD)
            BpChartReport.SetParameterValue("D_N2", Single.Parse(NN, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("D_AVG2", Single.Parse(NAVG, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("D_Max2", Single.Parse(NMax, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("D_Min2", Single.Parse(NMin, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("D_SD2", Single.Parse(NSD, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))

            data.getBPReportData(dateFrom, dateTo, timeFrom, timeTo, ifAllDate, ifAllTime, upperTarget, lowerTarget, 2, NN, NAVG, NMax, NMin, NSD)
            BpChartReport.SetParameterValue("D_N3", Single.Parse(NN, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("D_AVG3", Single.Parse(NAVG, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("D_Max3", Single.Parse(NMax, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("D_Min3", Single.Parse(NMin, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("D_SD3", Single.Parse(NSD, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))

            data.getBPReportData(dateFrom, dateTo, timeFrom, timeTo, ifAllDate, ifAllTime, 0, lowerTarget, 2, NN, NAVG, NMax, NMin, NSD)
            BpChartReport.SetParameterValue("D_N4", Single.Parse(NN, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("D_AVG4", Single.Parse(NAVG, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("D_Max4", Single.Parse(NMax, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("D_Min4", Single.Parse(NMin, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("D_SD4", Single.Parse(NSD, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))

            ' Same kind-3 call as in the other branch, with no thresholds.
            data.getBPReportData(dateFrom, dateTo, timeFrom, timeTo, ifAllDate, ifAllTime, 0, 0, 3, NN, NAVG, NMax, NMin, NSD)
            BpChartReport.SetParameterValue("H_N", Single.Parse(NN, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("H_AVG", Single.Parse(NAVG, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("H_Max", Single.Parse(NMax, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("H_Min", Single.Parse(NMin, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
            BpChartReport.SetParameterValue("H_SD", Single.Parse(NSD, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))

        End If

        ' Captions for the report's labels come from MainForm.rm, so the printed text follows the
        ' resource culture, not Lang.
        BpChartReport.SetParameterValue("TName", MainForm.rm.GetString("UserProfile_Name"))
        BpChartReport.SetParameterValue("TBirthday", MainForm.rm.GetString("UserProfile_Birthday"))
        BpChartReport.SetParameterValue("TSex", MainForm.rm.GetString("UserProfile_Sex"))
        BpChartReport.SetParameterValue("THeight", MainForm.rm.GetString("UserProfile_Height"))
        BpChartReport.SetParameterValue("TWeight", MainForm.rm.GetString("UserProfile_Weight"))
        BpChartReport.SetParameterValue("TSysTarget", MainForm.rm.GetString("UserProfile_BP_Sys_Target"))
        BpChartReport.SetParameterValue("TDiaTarget", MainForm.rm.GetString("UserProfile_BP_Dia_Target"))


        ' Headings for the statistics grid and its four rows.
        BpChartReport.SetParameterValue("TRange", MainForm.rm.GetString("RRange"))
        BpChartReport.SetParameterValue("TNumber", MainForm.rm.GetString("RNumber"))
        BpChartReport.SetParameterValue("TPercent", MainForm.rm.GetString("RPercent"))
        BpChartReport.SetParameterValue("TMax", MainForm.rm.GetString("RMax"))
        BpChartReport.SetParameterValue("TMin", MainForm.rm.GetString("RMin"))
        BpChartReport.SetParameterValue("TAverage", MainForm.rm.GetString("RAVG"))
        BpChartReport.SetParameterValue("TSD", MainForm.rm.GetString("RSD"))

        BpChartReport.SetParameterValue("TAll", MainForm.rm.GetString("RAll"))
        BpChartReport.SetParameterValue("TAbove", MainForm.rm.GetString("RAbove"))
        BpChartReport.SetParameterValue("TWithin", MainForm.rm.GetString("RWithin"))
        BpChartReport.SetParameterValue("TBelow", MainForm.rm.GetString("RBelow"))

        ' Column headings for the reading table, in the same order as the DataResult columns.
        BpChartReport.SetParameterValue("TDate", MainForm.rm.GetString("BGDataList_DataGridView_Date"))
        BpChartReport.SetParameterValue("TTime", MainForm.rm.GetString("BGDataList_DataGridView_Time"))
        BpChartReport.SetParameterValue("TSys", MainForm.rm.GetString("DataGridView_Sys"))
        BpChartReport.SetParameterValue("TDia", MainForm.rm.GetString("DataGridView_Dia"))
        BpChartReport.SetParameterValue("TPulse", MainForm.rm.GetString("DataGridView_Pulse"))
        BpChartReport.SetParameterValue("TNote", MainForm.rm.GetString("Note"))
        ' The print stamp is taken when the parameters are filled, with the same date and time
        ' formatting as the readings.
        BpChartReport.SetParameterValue("NowDate", PublicFunction.transOSDate(DateTime.Now))
        BpChartReport.SetParameterValue("NowTime", PublicFunction.transOSTime(DateTime.Now))
        ' The cursor is set back before the modal viewer opens, so the user does not see a wait
        ' cursor while viewing.
        Cursor = Cursors.Default
        ' ShowDialog blocks until the viewer closes. Only then are the viewer and the report
        ' disposed, the viewer first, because it holds the report.
        Dim ViewReport As New ReportViewForm(BpChartReport)
        ViewReport.ShowDialog()
        ViewReport.Dispose()
        BpChartReport.Dispose()

        ' Focus goes back to the query button once the viewer has closed.
        PB_OK.Focus()
    End Sub
    ''' <summary>
    ''' The four mouse handlers swap PB_OK's image by state. Enter and release show the hover image,
    ''' press shows the pressed image, and leave puts the normal image back.
    ''' </summary>
    Private Sub PB_OK_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PB_OK.MouseEnter
        PB_OK.Image = My.Resources.Resources.Button_OK_Move
    End Sub
    ''' <summary>
    ''' The pressed image stays until MouseUp or MouseLeave replaces it.
    ''' </summary>
    Private Sub PB_OK_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB_OK.MouseDown
        PB_OK.Image = My.Resources.Resources.Button_OK_Enter
    End Sub
    ''' <summary>
    ''' Release goes back to the hover image, since the pointer is still over the button.
    ''' </summary>
    Private Sub PB_OK_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB_OK.MouseUp
        PB_OK.Image = My.Resources.Resources.Button_OK_Move
    End Sub
    ''' <summary>
    ''' Leaving puts the normal image back, whatever state came before.
    ''' </summary>
    Private Sub PB_OK_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB_OK.MouseLeave
        PB_OK.Image = My.Resources.Resources.Button_OK
    End Sub

End Class
