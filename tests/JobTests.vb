''' <summary>
''' One short test a job, each from its start.
''' </summary>
Public Class JobTests
    Inherits DatabaseTest

    <Fact>
    Public Sub MainFormListsUsersAndOpensBothReportScreens()
        ' Bob is added before Alice, yet the list is expected in name order, Alice first.
        AddUser("U1", "Bob")
        AddUser("U2", "Alice")
        Dim f As MainForm = OpenMain(1)
        Assert.Equal({"Alice", "Bob"}, f.LB_User.Items.Cast(Of String).ToArray())
        ' Index 1 selects the second listed user. Each tab switch is followed by DoEvents, so that
        ' the tab page has built its report control before Controls(0) is read.
        f.LB_User.SelectedIndex = 1
        f.TabControl1.SelectedIndex = 0
        Application.DoEvents()
        Dim bg As BGPrintReport = CType(f.TP_BG.Controls(0), BGPrintReport)
        f.TabControl1.SelectedIndex = 1
        Application.DoEvents()
        Dim bp As BPPrintReport = CType(f.TP_BP.Controls(0), BPPrintReport)
        ' The counts pin how many choices each filter and chart-group combo box offers.
        Assert.Equal(5, bg.BgDataCondition1.ComboBox1.Items.Count)
        Assert.Equal(4, bg.ChartGroupComboBox1.ComboBox1.Items.Count)
        Assert.Equal(5, bp.BpDataCondition1.ComboBox2.Items.Count)
        Assert.Equal(3, bp.BpChartGroupComboBox1.ComboBox1.Items.Count)
        f.Close()
    End Sub

    <Fact>
    Public Sub BGReportOfTheLastSevenDays()
        AddBGWeek()
        Dim f As MainForm = OpenMain(0)
        ' OK is clicked with the screen's default settings. The main form is closed before the
        ' asserts, so no window stays open if one fails.
        Dim report = ClickOK(CType(f.TP_BG.Controls(0), BGPrintReport).PB_OK)
        f.Close()
        Assert.IsType(Of Report.BGReport)(report)
        ' The rows come newest first: 150 today, 65 two days back, then 190 and 95 from three days
        ' back.
        Assert.Equal({"150", "65", "190", "95"}, Rows(report).Rows.Cast(Of DataRow)().Select(Function(r) r("MR_Value1").ToString).ToArray())
        Assert.Equal(4, Param(report, "N1"))
        ' Average 500 / 4 = 125. SD is the sample one: squared deviations 900 + 4225 + 3600 + 625
        ' = 9350, divided by 3, root ≈ 55.83.
        Assert.Equal({"125.00", "190.00", "65.00", "55.83"}, {Param(report, "AVG1"), Param(report, "Max1"), Param(report, "Min1"), Param(report, "SD1")})
        ' Against the 70 to 180 target, one reading is above (190), two are inside (95, 150) and
        ' one is below (65); P2 to P4 give these as 25%, 50% and 25% of four.
        Assert.Equal({1, 2, 1}, {Param(report, "N2"), Param(report, "N3"), Param(report, "N4")})
        Assert.Equal({"100.00%", "25.00%", "50.00%", "25.00%"}, {Param(report, "P1"), Param(report, "P2"), Param(report, "P3"), Param(report, "P4")})
        Assert.Equal("Alice", Param(report, "UserName"))
        ' The first cell of the Images table is expected to be a byte array.
        Assert.IsType(Of Byte())(report.DataSource.Tables("Images").Rows(0)(0))
    End Sub

    <Fact>
    Public Sub BPReportOfTheLastSevenDays()
        AddBPWeek()
        Dim f As MainForm = OpenMain(1)
        Dim report = ClickOK(CType(f.TP_BP.Controls(0), BPPrintReport).PB_OK)
        f.Close()
        Assert.IsType(Of Report.BPReport)(report)
        ' All three BP readings fall in the default seven days.
        Assert.Equal(3, Rows(report).Rows.Count)
        ' Systolic 150, 120, 85 gives mean 355 / 3 ≈ 118.33 and sample SD sqrt(2116.67 / 2) ≈
        ' 32.53; these parameters are Singles.
        Assert.Equal({3.0F, 118.33F, 150.0F, 85.0F, 32.53F}, {Param(report, "S_N1"), Param(report, "S_AVG1"), Param(report, "S_Max1"), Param(report, "S_Min1"), Param(report, "S_SD1")})
        ' Against 90 to 140 systolic and 60 to 90 diastolic, one reading is above, one inside and
        ' one below in each case: 150, 120, 85 and 95, 80, 55.
        Assert.Equal({1.0F, 1.0F, 1.0F}, {Param(report, "S_N2"), Param(report, "S_N3"), Param(report, "S_N4")})
        Assert.Equal({1.0F, 1.0F, 1.0F}, {Param(report, "D_N2"), Param(report, "D_N3"), Param(report, "D_N4")})
        ' Pulse 72, 66, 80 gives mean 218 / 3 ≈ 72.67.
        Assert.Equal({3.0F, 72.67F, 80.0F, 66.0F}, {Param(report, "H_N"), Param(report, "H_AVG"), Param(report, "H_Max"), Param(report, "H_Min")})
        Assert.IsType(Of Byte())(report.DataSource.Tables("Images").Rows(0)(0))
    End Sub

    <Fact>
    Public Sub UserProfileTargetsAndSlotsComeBackAsWritten()
        Dim data As New GetData
        ' With no user yet showAddNew is true; one user turns it false, while canAddNew still
        ' allows more.
        Assert.True(PublicFunction.showAddNew())
        AddUser()
        Assert.False(PublicFunction.showAddNew())
        Assert.True(PublicFunction.canAddNew())
        Assert.Equal(1, data.getUserNum())
        Assert.Equal("U1", data.getUserID("Alice"))
        Assert.Equal("U1", data.getUserID().Rows(0)("UP_UserID"))
        Assert.True(data.ifUserNameExist("Alice"))
        Assert.True(data.ifUserIDExist("U1"))
        ' CheckNewUserID is true for an ID already stored.
        Assert.True(data.CheckNewUserID("U1"))
        Assert.Equal("Alice", PublicFunction.getUserData("U1", PublicFunction.UserDataType.Name))
        Assert.Equal("Female", PublicFunction.getUserData("U1", PublicFunction.UserDataType.Sex))
        Assert.Equal(180, PublicFunction.getUserTarget("U1", PublicFunction.TargetType.UpperTarget))
        Assert.Equal(3.9, PublicFunction.getUserTarget_1("U1", PublicFunction.TargetType.LowerTarget_1), 3)
        ' For UpperTarget this Single getter is expected to give 10.0, the profile's UP_TargetU1,
        ' not 180; likewise the systolic getter gives UP_Sys_TargetU1's 18.7.
        Assert.Equal(10.0F, PublicFunction.getUserTargetF("U1", PublicFunction.TargetType.UpperTarget))
        Assert.Equal(18.7F, PublicFunction.getUserTargetFloat("U1", PublicFunction.TargetType.UpperSysTarget))
        ' 08:00 lies between the first two slot boundaries, 07:00 and 09:00, so it is slot 2.
        Assert.Equal(2, PublicFunction.getUserSlot("U1", Clock(8, 0)))

        ' EditUser takes the slot times after the targets, then UP_AutoID.
        Dim edit As List(Of Object) = Profile("U1", "Alicia")
        ' Each profile pair takes two entries, so index 24 is UP_Time1 and 14 entries are the
        ' seven slot pairs. They move to the end, after the thermometer targets, with UP_AutoID
        ' appended last. The stub binds parameters by position, so their names play no part.
        Dim times As List(Of Object) = edit.GetRange(24, 14)
        edit.RemoveRange(24, 14)
        edit.AddRange(times)
        edit.AddRange({"UP_AutoID", data.getUserDataTable("U1").Rows(0)("UP_AutoID")})
        Assert.Equal(1, data.EditUser(Params(edit.ToArray())))
        Assert.Equal("Alicia", data.getUserName().Rows(0)("UP_Name"))
        Assert.Equal(140, Convert.ToInt32(data.getTarget("U1").Rows(0)("UP_Sys_TargetU")))
        ' Alicia has no readings, so she is deleted and no user is left, which ifFirstLogin is
        ' expected to report.
        data.DeleteUsers("Alicia")
        Assert.True(data.ifFirstLogin())
    End Sub

    <Fact>
    Public Sub UserSettingsAndMeterBinding()
        Dim data As New GetData
        AddUser()
        ' Meter 6 is expected to map to the same meter code that AddBG writes by default.
        Assert.Equal(1, data.AddUserSystemSet(Params("US_UserID", "U1", "US_Lang", 1, "US_BGUnit", 1, "US_Meter", 6, "US_UserNo", 1,
            "US_COM", "COM3", "US_BPUnit", 1, "US_HeightUnit", 1, "US_WeightUnit", 1, "US_ThermoUnit", 1)))
        Assert.Equal("TD3261", data.getUSSMeterName("U1"))
        Dim userNo As DataRow = data.GetUserNo("U1").Rows(0)
        ' UserNo 5 is the meter's own user count, matching getMeterUserNo(6) in Meters.
        Assert.Equal({1, 5}, {Convert.ToInt32(userNo("US_UserNo")), Convert.ToInt32(userNo("UserNo"))})
        ' EditUSSMeter takes meter, port and user number first and the user ID last, the order in
        ' which its placeholders are bound.
        Assert.Equal(1, data.EditUSSMeter(Params("US_Meter", 4, "US_COM", "COM4", "US_UserNo", 2, "US_UserID", "U1")))
        Assert.Equal("TD3232", data.getUSSMeterName("U1"))
        Dim autoID As Object = data.getUserSystemSetTable("U1").Rows(0)("US_AutoID")
        ' The call names US_EARUnit and leaves out US_ThermoUnit, yet US_ThermoUnit is then
        ' expected to read 2. The eighth value lands in whatever column the eighth placeholder
        ' sets.
        Assert.Equal(1, data.EditUserSystemSet(Params("US_UserID", "U1", "US_Lang", 1, "US_BGUnit", 2, "US_Meter", 4, "US_UserNo", 2,
            "US_COM", "COM4", "US_BPUnit", 2, "US_EARUnit", 2, "US_HeightUnit", 1, "US_WeightUnit", 1, "US_AutoID", autoID)))
        Dim row As DataRow = data.getUserSystemSetTable("U1").Rows(0)
        Assert.Equal({2, 2, 1}, {Convert.ToInt32(row("US_BGUnit")), Convert.ToInt32(row("US_ThermoUnit")), Convert.ToInt32(row("US_HeightUnit"))})
    End Sub

    <Fact>
    Public Sub BGReadingsAreAddedEditedFoundAndDeleted()
        AddUser()
        Dim data As New GetData("U1")
        ' AddGBData takes the user ID on its own and, as parameters, only the date, time, slot,
        ' value and note.
        Assert.Equal(1, data.AddGBData("U1", Params("MR_Date", Today, "MR_Time", Clock(7, 30), "MR_Slot", 1, "MR_Value1", 120, "MR_Note", "fasting")))
        Dim row As DataRow = data.getBGDataString(Today, Today, 0, "en", True).Rows(0)
        ' Slot 1 reads as "Before breakfast" and the value comes back as the text "120"; once the
        ' edit moves it to slot 3, it reads "Before lunch".
        Assert.Equal({"120", "Before breakfast", "fasting"}, {row("MR_Value1"), row("LI_Context"), row("MR_Note")})
        Dim autoID As Integer = Convert.ToInt32(row("MR_AutoID"))
        Assert.Equal(1, data.EditGBData(autoID, Params("MR_Date", Today, "MR_Time", Clock(9, 30), "MR_Slot", 3, "MR_Note", "late")))
        Assert.Equal("Before lunch", data.getBGDataString(Today, Today, 0, "en", True).Rows(0)("LI_Context"))
        ' The edit leaves the value as it was, so ifExist on 120 finds the reading at its new
        ' time.
        Assert.True(data.ifExist(1, Params("MR_UserID", "U1", "MR_Date", Today, "MR_Time", Clock(9, 30), "MR_Value1", 120)))
        AddBG(Today, Clock(12, 0), 4, 140)
        ' Slot 4 without the all-dates flag finds the 12:00 reading added by AddBG, whose default
        ' project code getMProjCode is expected to return for the ID as text.
        Dim coded As Integer = Convert.ToInt32(data.getBGDataString(Today, Today, 4, "en", False).Rows(0)("MR_AutoID"))
        Assert.Equal("TD3261", data.getMProjCode(coded.ToString))
        ' Deleting the edited reading leaves only the 12:00 one.
        Assert.Equal(1, data.delBGData(autoID))
        Assert.Equal(1, data.getBGDataString(Today, Today, 0, "en", True).Rows.Count)
    End Sub

    <Fact>
    Public Sub BPReadingsAndTheirStatistics()
        AddBPWeek()
        Dim data As New GetData("U1")
        Dim rows As DataTable = data.getBPData(Today, Today, Today, Today, True, True)
        Assert.Equal(3, rows.Rows.Count)
        ' Row 0 is today's 85/55/80, the newest.
        Assert.Equal(85.0, Convert.ToDouble(rows.Rows(0)("MR_Value1")))
        ' The edit moves that reading to 21:00 yesterday, where a range of yesterday with the time
        ' filter off finds it as the first row.
        Assert.Equal(1, data.EditBPData(Params("MR_UserID", "U1", "MR_Date", Today.AddDays(-1), "MR_Time", Clock(21, 0), "MR_Note", "moved", "MR_AutoID", rows.Rows(0)("MR_AutoID"))))
        Dim report As DataTable = data.getBPReportData(Today.AddDays(-1), Today.AddDays(-1), Today, Today, False, True)
        Assert.Equal("moved", report.Rows(0)("MR_Note"))
        Dim n, avg, max, min, sd As String
        ' Value 2 is diastolic: 95, 80 and 55 give mean 230 / 3 ≈ 76.67 and sample SD sqrt(816.67
        ' / 2) ≈ 20.21.
        data.getBPReportData(Today, Today, Today, Today, True, True, 0, 0, 2, n, avg, max, min, sd)
        Assert.Equal({"3", "76.67", "95.00", "55.00", "20.21"}, {n, avg, max, min, sd})
        ' Only systolic 120 falls in 90 to 140, giving count 1, average 120 and SD 0 for a single
        ' value.
        Dim st As DataRow = data.getBPReportSTData(Today, Today, Today, Today, True, True, 140, 90, 1).Rows(0)
        Assert.Equal({1.0, 120.0, 0.0}, {Convert.ToDouble(st("VCOU")), Convert.ToDouble(st("VAVG")), Convert.ToDouble(st("VSD"))})
        ' Value 3, the pulse, counts all three when no bounds are set.
        Assert.Equal(3.0, Convert.ToDouble(data.getBPReportSTData(Today, Today, Today, Today, True, True, 0, 0, 3).Rows(0)("VCOU")))
    End Sub

    <Fact>
    Public Sub ThermometerReadings()
        AddUser()
        Dim data As New GetData("U1")
        For Each r As Object() In {New Object() {Today, Clock(8, 0), 365}, New Object() {Today, Clock(20, 0), 380}}
            ' Type 60 readings have slot 0 and an empty BG type and project code. They are stored
            ' as 365 and 380, which the report below gives as 36.50 and 38.00.
            data.AddResult(Params("MR_UserID", "U1", "MR_Date", r(0), "MR_Time", r(1), "MR_Slot", 0, "MR_Type", 60, "MR_Value1", r(2),
                "MR_Value2", 0, "MR_Value3", 0, "MR_BGType", "", "MR_Note", "", "MR_Now", Date.Now, "MR_MProjCode", ""))
        Next
        ' 06:00 to 12:00 keeps only the 08:00 reading.
        Dim rows As DataTable = data.getThermoData(Today, Today, Clock(6, 0), Clock(12, 0), False, False)
        Assert.Equal(365.0, Convert.ToDouble(rows.Rows.Cast(Of DataRow).Single()("MR_Value1")))
        Assert.Equal(1, data.EditThermoData(Convert.ToInt32(rows.Rows(0)("MR_AutoID")), Params("MR_Date", Today, "MR_Time", Clock(9, 0), "MR_Note", "ear")))
        ' After the move to 09:00, the edited reading is row 1, and the newer 20:00 one is row 0.
        Assert.Equal("ear", data.getThermoReportData(Today, Today, Today, Today, True, True).Rows(1)("MR_Note"))
        Dim n, avg, max, min, sd As String
        ' The bounds here are in degrees: mean (36.5 + 38.0) / 2 = 37.25 and sample SD 1.5 /
        ' sqrt(2) ≈ 1.06.
        data.getThermoReportData(Today, Today, Today, Today, True, True, 38.0F, 36.0F, n, avg, max, min, sd)
        Assert.Equal({"2", "37.25", "38.00", "36.50", "1.06"}, {n, avg, max, min, sd})
        ' This query takes its bounds in stored units: upper 370 alone counts the 380 reading,
        ' which is also the maximum.
        Dim st As DataRow = data.getThermoReportSTData(Today, Today, Today, Today, True, True, 370, 0).Rows(0)
        Assert.Equal({1.0, 380.0}, {Convert.ToDouble(st("VCOU")), Convert.ToDouble(st("VMAX"))})
        ' Under a culture with a decimal comma, 372.5 must still act as a bound and find the 380
        ' reading. CloseDialogs closes any message box the call raises, and Finally restores the
        ' culture so later tests are unaffected.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Assert.Equal(1.0, Convert.ToDouble(CloseDialogs(Function() data.getThermoReportSTData(Today, Today, Today, Today, True, True, 372.5F, 0)).Rows(0)("VCOU")))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = MainForm.OriginalCulture
        End Try
        Assert.Equal(2, data.getThermoChartScatterData1(GetData.ChartGroup.MTime, "en", Today, Today, Today, Today, False, True).Rows.Count)
        ' Both readings fall today, so the daily average is (365 + 380) / 2 = 372.5 in stored
        ' units.
        Dim avgs As DataTable = data.getThermoChartScatterAVGData1(GetData.ChartGroup.MDate, "en", Today, Today, Today, Today, False, True)
        Assert.Equal(372.5, Convert.ToDouble(avgs.Rows(0)("MR_Avg")))
    End Sub

    <Fact>
    Public Sub BGChartAndStatisticsQueries()
        AddBGWeek()
        Dim data As New GetData("U1")
        Dim from As Date = Today.AddDays(-7)
        Assert.Equal(4, data.getBGChartScatterData(GetData.ChartGroup.MDate, from, Today, "en").Rows.Count)
        Dim sqlAvg As DataTable = data.getBGChartScatterAVGData(GetData.ChartGroup.MSlot, from, Today, "en")
        ' Averages group by slot: slot 1 (95, 65) averages 80, slot 2 holds 150 and slot 4 holds
        ' 190, each labelled with its slot name.
        Assert.Equal({"Before breakfast", "After breakfast", "After lunch"}, sqlAvg.Rows.Cast(Of DataRow)().Select(Function(r) r("XAis").ToString).ToArray())
        Assert.Equal(80.0, Convert.ToDouble(sqlAvg.Rows(0)("MR_Avg")))
        Assert.Equal(4, data.getBGChartScatterData1(GetData.ChartGroup.MTime, from, Today, "en", 0, False).Rows.Count)
        Dim avg As DataTable = data.getBGChartScatterAVGData1(GetData.ChartGroup.MDate, from, Today, "en", 0, False)
        ' By date, oldest first: three days back (95 + 190) / 2 = 142.5, then 65, then 150.
        Assert.Equal({142.5F, 65.0F, 150.0F}, avg.Rows.Cast(Of DataRow)().Select(Function(r) CSng(r("MR_Avg"))).ToArray())
        Assert.Equal(4, data.getBGReportData(from, Today, 0, "en", False).Rows.Count)
        Dim st As DataRow = data.getBGReportSTData(from, Today, 0, False, 180, 70).Rows(0)
        ' Inside 70 to 180 lie 95 and 150, giving count 2 and mean 122.5.
        Assert.Equal({2.0F, 122.5F}, {st("VCOU"), st("VAvg")})
        Dim n, a, max, min, sd As String
        data.getBGReportSTData(from, Today, 1, "en", False, 0, 0, n, a, max, min, sd)
        ' Slot 1 alone holds 95 and 65, giving mean 80 and sample SD 30 / sqrt(2) ≈ 21.21.
        Assert.Equal({"2", "80.00", "95.00", "65.00", "21.21"}, {n, a, max, min, sd})
        ' Dispose puts the setting back to 1. In mmol/L, the same two readings inside 3.9 to 10
        ' average 6.8.
        My.Settings.SBGUnit = 2
        Dim mmol As DataRow = data.getBGReportSTData_mmol(from, Today, 0, False, 10, 3.9).Rows(0)
        Assert.Equal({2.0F, 6.8F}, {mmol("VCOU"), mmol("VAvg")})
    End Sub

    <Fact>
    Public Sub ListsAndLabels()
        Dim data As New GetData
        ' Counts and labels come from the English rows of the database made from the shipped
        ' schema.
        Assert.Equal(9, data.getSlotItem("en", 1).Rows.Count)
        Assert.Equal(8, data.getSlotItem("en", 2).Rows.Count)
        Assert.Equal(4, data.getTimeRangeItem("en", 2).Rows.Count)
        Assert.Equal("ft/in", data.getLanguageItem("HeightUnit", "en").Rows(0)("LI_Context"))
        Assert.Equal("cm", data.getLanguageItem2("HeightUnit", "en").Rows(0)("LI_Context"))
        Assert.Equal("English", data.getLanguageInfo().Rows(0)("LanguageName"))
        Assert.Equal("en", data.getLanguageInfo("Language", "en").Rows(0)("LanguageName"))
        ' Saturday has code 7 and code 2 reads Monday, so weekday codes run from 1 for Sunday.
        Assert.Equal(7, Convert.ToInt32(data.getCDE("en", "WeekDayName", "Saturday").Rows(0)("LI_Cde")))
        Assert.Equal("Monday", data.getContext("en", "WeekDayName", 2).Rows(0)("LI_Context"))
        Assert.Equal("Meter", data.getShowType())
        Assert.Equal(4, PublicFunction.getGroupCde("en", "chartgroup", "Slot"))
        Assert.Equal("mmol/L", PublicFunction.getGroupContext("en", "BGUnit", 2))
    End Sub

    <Fact>
    Public Sub Meters()
        Dim data As New GetData
        Assert.Equal(6, data.getMeterInfo().Rows.Count)
        ' A meter's ID is found either by its hyphenated display name or by its number.
        Assert.Equal("TD3261", data.getMeterID("TD-3261"))
        Assert.Equal("TD4222B", data.getMeterID(2))
        Assert.True(data.getMeterType(6))
        Assert.False(data.getMeterType(1))
        Assert.Equal(5, data.getMeterUserNo(6))
        Assert.Equal(1, data.getMeterUserNo("TD3018"))
        Assert.Equal("TD-3018", data.getMeterName(1))
        Assert.False(PublicFunction.IfOfferUpdateTime("TD3018"))
        Assert.True(PublicFunction.IfOfferUpdateTime("TD3261"))
        Assert.False(PublicFunction.IfOfferClearData("TD3252"))
        Assert.True(PublicFunction.IfOfferClearData("TD3261"))
        Assert.True(PublicFunction.getRoundStatus("td3261x"))
        Assert.False(PublicFunction.getRoundStatus("TD32"))
    End Sub

    <Fact>
    Public Sub UpdateLocationPointsAtThisMachine()
        ' The update path is expected to name this machine rather than a remote host.
        Assert.Equal("http://localhost/Teldalor/LiveUpdate/", New GetData().GetLiveUpdateRemotePath())
    End Sub

    <Fact>
    Public Sub NumberEntryChecks()
        Dim typed As String = "5.5"
        Assert.True(PublicFunction.IsNumeric(typed))
        ' A comma decimal is turned into a point.
        Assert.Equal("5.5", PublicFunction.UintCulture("5,5"))
        Assert.True(PublicFunction.IsWholeNumber("12"))
        ' Both range ends count as inside: 20 passes with 20 to 600, and 601 fails.
        Assert.True(PublicFunction.CheckTypeAndRange2("20", 20, 600))
        Assert.False(PublicFunction.CheckTypeAndRange2("601", 20, 600))
        ' stringDecimal cuts to two decimals rather than rounding: 1.239 gives 1.23.
        Assert.Equal("1.23", PublicFunction.stringDecimal("1.239"))
    End Sub

    <Fact>
    Public Sub UnitConversionAndRounding()
        Assert.Equal(100.0F, PublicFunction.chFormValue_BG(100))
        Assert.Equal(125.0F, PublicFunction.chFormValue_BP(125, True))
        Assert.Equal(36.5F, PublicFunction.chFormValue_Thermo(365))
        Assert.Equal(70.0F, PublicFunction.chDBValue_Weight(70.04F))
        Assert.Equal(175.0F, PublicFunction.chDBValue_Height(175, 3))
        Assert.Equal(5.6F, PublicFunction.BGValue1(100))
        ' 36.5 °C times 1.8 plus 32 gives 97.7 °F.
        Assert.Equal(97.7F, PublicFunction.changeThermoCtoF(36.5F))
        ' myRound drops the second decimal (5.59 to 5.5), myRound2 raises it (5.51 to 5.6), and
        ' my_NON_FLOAT_Round drops all decimals (8.94 to 8).
        Assert.Equal(5.5F, PublicFunction.myRound(5.59F))
        Assert.Equal(5.6F, PublicFunction.myRound2(5.51F))
        Assert.Equal(8.0F, PublicFunction.my_NON_FLOAT_Round(8.94F))
    End Sub

    <Fact>
    Public Sub DisplayOfReadingsAndDates()
        Assert.Equal("100", PublicFunction.setBGDisplay(100, True))
        Assert.Equal("15.6", PublicFunction.setKetoneDisplay(45))
        Assert.Equal(1, PublicFunction.getBGUnit())
        ' Dates and times are formatted with the culture saved at start, not the test thread's; a
        ' DBNull date gives an empty string.
        Assert.Equal(New Date(2026, 12, 1).ToString(PublicFunction.getOSDateFormat(), MainForm.OriginalCulture), PublicFunction.transOSDate(New Date(2026, 12, 1)))
        Assert.Equal(Clock(19, 5).ToString("tt HH:mm", MainForm.OriginalCulture), PublicFunction.transOSTime(Clock(19, 5)))
        Assert.Equal("", PublicFunction.transOSDate(DBNull.Value))
    End Sub

    <Fact>
    Public Sub StatisticsOfTwoReadings()
        ' Two readings, 4 and 2: mean 3, and sample SD sqrt(2 / 1) ≈ 1.414.
        Dim s As PublicFunction.Statistics = PublicFunction.calStatistics(New List(Of Single) From {4, 2})
        Assert.Equal({2.0F, 3.0F, 4.0F, 2.0F}, {s.Count, s.AVG, s.MAX, s.MIN})
        Assert.Equal(1.414, s.STD, 3)
    End Sub

    <Fact>
    Public Sub PickerLookup()
        Dim panel As New TableLayoutPanel
        Dim picker As New DateTimePicker With {.Name = "DTP_Time1"}
        panel.Controls.Add(New Label With {.Name = "Label1"})
        panel.Controls.Add(picker)
        ' The picker is found by name among the panel's controls, and a name not present gives
        ' Nothing.
        Assert.Same(picker, PublicFunction.GetFormControlByName(panel, "DTP_Time1"))
        Assert.Null(PublicFunction.GetFormControlByName(panel, "DTP_Time2"))
    End Sub
End Class
