''' <summary>
''' The report screens as MainForm shows them: their filters, the chart and the unit branches of
''' the reports.
''' </summary>
Public Class ReportScreenTests
    Inherits DatabaseTest

    ''' <summary>
    ''' The report screen must be the first control on the BG tab page, or the cast throws.
    ''' </summary>
    Private Shared Function BGScreen(ByVal f As MainForm) As BGPrintReport
        Return CType(f.TP_BG.Controls(0), BGPrintReport)
    End Function

    ''' <summary>
    ''' The same rule holds for the BP tab page.
    ''' </summary>
    Private Shared Function BPScreen(ByVal f As MainForm) As BPPrintReport
        Return CType(f.TP_BP.Controls(0), BPPrintReport)
    End Function

    <Fact>
    Public Sub APeriodChoiceMovesTheDatesTheReportReads()
        AddBGWeek()
        AddBG(Today.AddDays(-20), Clock(7, 0), 1, 110)
        AddBG(Today.AddDays(-200), Clock(7, 0), 1, 120)
        Dim f As MainForm = OpenMain(0)
        Dim screen As BGPrintReport = BGScreen(f)
        ' The default period starts 7 days back and reads the week's 4 rows. Period 2 starts 30
        ' days back and adds the reading from 20 days ago, and period 5 reaches the one from 200
        ' days back.
        Assert.Equal(Today.AddDays(-7), screen.BgDataCondition1.DTP_BGFrom.Value.Date)
        Assert.Equal(4, Rows(ClickOK(screen.PB_OK)).Rows.Count)
        screen.BgDataCondition1.ComboBox1.SelectedValue = 2
        Assert.Equal(Today.AddDays(-30), screen.BgDataCondition1.DTP_BGFrom.Value.Date)
        Assert.Equal(5, Rows(ClickOK(screen.PB_OK)).Rows.Count)
        screen.BgDataCondition1.ComboBox1.SelectedValue = 5
        Assert.Equal(6, Rows(ClickOK(screen.PB_OK)).Rows.Count)
        ' RadioButton2 switches to the custom dates, and a range from 3 to 2 days back gives 3
        ' rows.
        screen.BgDataCondition1.RadioButton2.Checked = True
        screen.BgDataCondition1.DTP_BGFrom.Value = Today.AddDays(-3)
        screen.BgDataCondition1.DTP_BGTo.Value = Today.AddDays(-2)
        Assert.Equal(3, Rows(ClickOK(screen.PB_OK)).Rows.Count)
        f.Close()
    End Sub

    <Fact>
    Public Sub ASlotNarrowsTheBGRows()
        AddBGWeek()
        Dim f As MainForm = OpenMain(0)
        Dim screen As BGPrintReport = BGScreen(f)
        ' Slot 1 keeps only the 65 and 95 readings, and N1 counts the same 2 rows.
        screen.BgDataCondition1.SlotComboBox1.ComboBox1.SelectedValue = 1
        Dim report = ClickOK(screen.PB_OK)
        f.Close()
        Assert.Equal({"65", "95"}, Rows(report).Rows.Cast(Of DataRow).Select(Function(r) r("MR_Value1").ToString).ToArray())
        Assert.Equal(2, Param(report, "N1"))
    End Sub

    <Fact>
    Public Sub AllDayAndATimeOfDayOnTheBPReport()
        AddBPWeek()
        AddBP(Today.AddDays(-100), Clock(13, 0), 130, 85, 70)
        Dim f As MainForm = OpenMain(1)
        Dim screen As BPPrintReport = BPScreen(f)
        ' The default period gives the week's 3 readings, and period 5 adds the one from 100 days
        ' back.
        Assert.Equal(3, Rows(ClickOK(screen.PB_OK)).Rows.Count)
        screen.BpDataCondition1.ComboBox1.SelectedValue = 5
        Assert.Equal(4, Rows(ClickOK(screen.PB_OK)).Rows.Count)
        ' Time-of-day choice 2 sets the pickers to 6 to 11 o'clock, which leaves the 85 and 150
        ' readings, and H_N counts them.
        screen.BpDataCondition1.ComboBox2.SelectedValue = 2
        Assert.Equal({6, 11}, {screen.BpDataCondition1.DateTimePicker1.Value.Hour, screen.BpDataCondition1.DateTimePicker2.Value.Hour})
        Dim morning = ClickOK(screen.PB_OK)
        Assert.Equal({"85", "150"}, Rows(morning).Rows.Cast(Of DataRow).Select(Function(r) r("MR_Value1").ToString).ToArray())
        Assert.Equal(2.0F, Param(morning, "H_N"))
        ' RadioButton4 uses the picker hours themselves, here 12 to 23.
        screen.BpDataCondition1.RadioButton4.Checked = True
        screen.BpDataCondition1.DateTimePicker1.Value = Today.AddHours(12)
        screen.BpDataCondition1.DateTimePicker2.Value = Today.AddHours(23)
        Assert.Equal(2, Rows(ClickOK(screen.PB_OK)).Rows.Count)
        f.Close()
    End Sub

    <Fact>
    Public Sub TheChartShowsTheReadingsOfTheRange()
        ' The points' colour is looked for above the legend, which shows it too.
        AddBGWeek()
        Dim f As MainForm = OpenMain(0)
        Dim screen As BGPrintReport = BGScreen(f)
        ' The search skips the bottom 40 pixel rows and looks for any RoyalBlue pixel.
        Dim drawn As Func(Of Bitmap, Boolean) = Function(b) Enumerable.Range(0, b.Width).Any(Function(x) Enumerable.Range(0, b.Height - 40).Any(Function(y) b.GetPixel(x, y).ToArgb() = Color.RoyalBlue.ToArgb()))
        Using chart As New Bitmap(New IO.MemoryStream(screen.getChart()))
            Assert.Equal(New Size(690, 404), chart.Size)
            Assert.True(drawn(chart))
        End Using
        ' The custom range from 100 to 90 days back holds no readings, so no point gets drawn.
        screen.BgDataCondition1.RadioButton2.Checked = True
        screen.BgDataCondition1.DTP_BGFrom.Value = Today.AddDays(-100)
        screen.BgDataCondition1.DTP_BGTo.Value = Today.AddDays(-90)
        Using chart As New Bitmap(New IO.MemoryStream(screen.getChart()))
            Assert.False(drawn(chart))
        End Using
        f.Close()
    End Sub

    <Fact>
    Public Sub MmolPerLitreAndKilopascal()
        AddBGWeek()
        AddBP(Today.AddDays(-3), Clock(7, 0), 150, 95, 72)
        AddBP(Today.AddDays(-2), Clock(19, 0), 120, 80, 66)
        AddBP(Today, Clock(8, 0), 85, 55, 80)
        ' Unit setting 2 switches the reports to mmol/L and kPa, as the BG_Unit and BP_Unit
        ' parameters show.
        My.Settings.SBGUnit = 2
        My.Settings.SBPUnit = 2
        Dim f As MainForm = OpenMain(1)
        ' The form opens on the BP tab. Selecting tab 0 and pumping messages lets the BG page
        ' handle the switch before both reports are taken.
        f.TabControl1.SelectedIndex = 0
        Application.DoEvents()
        Dim bg = ClickOK(BGScreen(f).PB_OK)
        Dim bp = ClickOK(BPScreen(f).PB_OK)
        f.Close()
        ' Values are rounded to one decimal and lose a trailing zero, so targets read "10" and BP
        ' rows read "16" and "20".
        Assert.Equal({"8.3", "3.6", "10.6", "5.3"}, Rows(bg).Rows.Cast(Of DataRow).Select(Function(r) r("MR_Value1").ToString).ToArray())
        Assert.Equal({"10", "3.9", "mmol/L"}, {Param(bg, "UTraget"), Param(bg, "LTraget"), Param(bg, "BG_Unit")})
        Assert.Equal({1, 2, 1}, {Param(bg, "N2"), Param(bg, "N3"), Param(bg, "N4")})
        ' AVG1 keeps two decimals and equals the mean of the four shown values: 27.8 / 4 = 6.95.
        Assert.Equal("6.95", Param(bg, "AVG1"))
        ' BP rows come newest first. Today's 85 mmHg is 11.3 kPa, and the 120 and 150 mmHg
        ' readings become 16 and 20.
        Assert.Equal({"11.3", "16", "20"}, Rows(bp).Rows.Cast(Of DataRow).Select(Function(r) r("MR_Value1").ToString).ToArray())
        Assert.Equal({"18.7", "kPa"}, {Param(bp, "Sys_LTraget"), Param(bp, "BP_Unit")})
        ' Each of the three systolic readings falls into a different count, S_N2 to S_N4.
        Assert.Equal({1.0F, 1.0F, 1.0F}, {Param(bp, "S_N2"), Param(bp, "S_N3"), Param(bp, "S_N4")})
    End Sub

    <Fact>
    Public Sub FeetAndInchesAndNoReadingsInRange()
        ' With only a user and no readings, the report still builds. Height shows as "5ft5in", the
        ' counts are 0, the percentages are "0%" and AVG1 is "0.00".
        AddUser()
        My.Settings.SHeightUnit = 2
        Dim f As MainForm = OpenMain(0)
        Dim report = ClickOK(BGScreen(f).PB_OK)
        f.Close()
        Assert.Equal("5ft5in", Param(report, "Height"))
        Assert.Equal(0, Param(report, "N1"))
        Assert.Equal({"0%", "0%", "0%", "0%"}, {Param(report, "P1"), Param(report, "P2"), Param(report, "P3"), Param(report, "P4")})
        Assert.Equal("0.00", Param(report, "AVG1"))
    End Sub
End Class
