''' <summary>
''' The rules the data jobs rest on, through GetData on a fresh database.
''' </summary>
Public Class DataRuleTests
    Inherits DatabaseTest

    ''' <summary>
    ''' Each test gets its own GetData, since xUnit builds a new class instance per test; its reads
    ''' are for "U1", the MR_UserID that every helper writes.
    ''' </summary>
    Private ReadOnly data As New GetData("U1")

    <Fact>
    Public Sub DateRangeAndIfAllSwitches()
        AddBGWeek()
        AddBG(Today.AddDays(-20), Clock(7, 0), 1, 110)
        AddBP(Today.AddDays(-20), Clock(7, 0), 130, 85, 70)
        ' With the four BG readings of the week plus one BG and one BP reading 20 days back, a
        ' seven-day range holds four BG rows. The five expected with True count the old reading
        ' too, so that flag is expected to drop the date range.
        Assert.Equal(4, data.getBGReportData(Today.AddDays(-7), Today, 0, "en", False).Rows.Count)
        Assert.Equal(5, data.getBGReportData(Today.AddDays(-7), Today, 0, "en", True).Rows.Count)
        ' A one-day range two days back holds only the 65 reading.
        Assert.Equal(1, data.getBGReportData(Today.AddDays(-2), Today.AddDays(-2), 0, "en", False).Rows.Count)
        ' The only BP reading is 20 days back, so the range finds none, while True as fifth
        ' argument is expected to reach it.
        Assert.Equal(0, data.getBPData(Today.AddDays(-7), Today, Today, Today, False, True).Rows.Count)
        Assert.Equal(1, data.getBPData(Today.AddDays(-7), Today, Today, Today, True, True).Rows.Count)
    End Sub

    <Fact>
    Public Sub SlotZeroMeansEverySlot()
        AddBGWeek()
        ' Slot 0 with True counts all four readings whatever their slot, so zero stands for no
        ' slot filter rather than a slot number.
        Assert.Equal(4, data.getBGReportData(Today, Today, 0, "en", True).Rows.Count)
        ' Slot 1 holds 65 and 95, expected newest first: the 65 is two days back, the 95 three.
        Assert.Equal({"65", "95"}, data.getBGDataString(Today, Today, 1, "en", True).Rows.Cast(Of DataRow).Select(Function(r) r("MR_Value1").ToString).ToArray())
        Assert.Equal(2, data.getBGChartScatterData1(GetData.ChartGroup.MSlot, Today, Today, "en", 1, True).Rows.Count)
    End Sub

    <Fact>
    Public Sub ChartsAndStatisticsKeepStoredValuesFrom20To600()
        AddUser()
        AddBG(Today, Clock(7, 0), 1, 19)
        AddBG(Today, Clock(8, 0), 1, 20)
        AddBG(Today, Clock(9, 0), 1, 600)
        AddBG(Today, Clock(10, 0), 1, 601)
        ' The report lists all four readings, 19 and 601 included. The chart and statistics keep
        ' only 20 and 600: two points, an average of (20 + 600) / 2 = 310, and a count of two with
        ' 600 and 20 as the ends.
        Assert.Equal(4, data.getBGReportData(Today, Today, 0, "en", False).Rows.Count)
        Assert.Equal(2, data.getBGChartScatterData1(GetData.ChartGroup.MDate, Today, Today, "en", 0, False).Rows.Count)
        Assert.Equal(310.0F, CSng(data.getBGChartScatterAVGData1(GetData.ChartGroup.MDate, Today, Today, "en", 0, False).Rows(0)("MR_Avg")))
        Dim n, avg, max, min, sd As String
        data.getBGReportSTData(Today, Today, 0, "en", False, 0, 0, n, avg, max, min, sd)
        Assert.Equal({"2", "600.00", "20.00"}, {n, max, min})
    End Sub

    <Fact>
    Public Sub HourFiltersKeepWholeHoursBetweenTheEnds()
        AddUser()
        ' Readings just either side of 08:00 and 18:00 test both ends of the hour filter.
        For Each t As Date In {Clock(7, 59), Clock(8, 0), Clock(17, 59), Clock(18, 0)}
            AddBP(Today, t, 120, 80, 70)
        Next
        ' With both flags False, 08:30 to 17:15 keeps readings whose hour is 8 to 17. So 08:00 and
        ' 17:59 stay, and 07:59 and 18:00 go, with the newest first; the minutes of the bounds are
        ' not expected to count.
        Dim kept As DataTable = data.getBPData(Today, Today, Clock(8, 30), Clock(17, 15), False, False)
        Assert.Equal({"17:59", "08:00"}, kept.Rows.Cast(Of DataRow).Select(Function(r) CDate(r("MR_Time")).ToString("HH:mm")).ToArray())
        Assert.Equal(2, data.getBPReportData(Today, Today, Clock(8, 30), Clock(17, 15), False, False).Rows.Count)
        ' A start after the end is not read as wrapping past midnight: 18:00 to 07:00 is expected
        ' to keep nothing.
        Assert.Equal(0, data.getBPData(Today, Today, Clock(18, 0), Clock(7, 0), False, False).Rows.Count)
    End Sub

    <Fact>
    Public Sub WeekdaysGroupFromSundayInWeekdayOrder()
        AddUser()
        AddBG(New Date(2026, 12, 9), Clock(7, 0), 1, 100)   ' a Wednesday
        AddBG(New Date(2026, 12, 12), Clock(7, 0), 1, 120)  ' a Saturday
        AddBG(New Date(2026, 12, 13), Clock(7, 0), 1, 140)  ' a Sunday
        AddBG(New Date(2026, 12, 13), Clock(9, 0), 2, 160)
        AddBP(New Date(2026, 12, 12), Clock(7, 0), 120, 80, 70)
        AddBP(New Date(2026, 12, 13), Clock(7, 0), 130, 90, 70)
        ' The ranges say Today to Today, but True as last argument takes in these readings of
        ' other days. The points are expected grouped from Sunday onward, the two Sunday readings
        ' first.
        Dim points As DataTable = data.getBGChartScatterData1(GetData.ChartGroup.MWeek, Today, Today, "en", 0, True)
        Assert.Equal({"Sunday", "Sunday", "Wednesday", "Saturday"}, points.Rows.Cast(Of DataRow).Select(Function(r) r("XAis").ToString).ToArray())
        Dim avg As DataTable = data.getBGChartScatterAVGData1(GetData.ChartGroup.MWeek, Today, Today, "en", 0, True)
        Assert.Equal({"Sunday", "Wednesday", "Saturday"}, avg.Rows.Cast(Of DataRow).Select(Function(r) r("XAis").ToString).ToArray())
        ' Per-day averages: Sunday (140 + 160) / 2 = 150, Wednesday 100, Saturday 120.
        Assert.Equal({150.0F, 100.0F, 120.0F}, avg.Rows.Cast(Of DataRow).Select(Function(r) CSng(r("MR_Avg"))).ToArray())
        ' BP readings fall only on Saturday and Sunday, so the BP groups have no Wednesday.
        Dim bp As DataTable = data.getBPChartScatterAVGData1(GetData.ChartGroup.MWeek, "en", Today, Today, Today, Today, True, True)
        Assert.Equal({"Sunday", "Saturday"}, bp.Rows.Cast(Of DataRow).Select(Function(r) r("XAis").ToString).ToArray())
        Assert.Equal({"Sunday", "Saturday"}, data.getBPChartScatterData1(GetData.ChartGroup.MWeek, "en", Today, Today, Today, Today, True, True).Rows.Cast(Of DataRow).Select(Function(r) r("XAis").ToString).ToArray())
    End Sub

    <Fact>
    Public Sub ZeroMeansAnUnsetBound()
        AddBGWeek()
        Dim counts As New List(Of String)
        ' Each band is upper then lower, over the readings 95, 190, 65 and 150. 0/0 counts all 4
        ' and 180 alone counts those above it (190). 180 with 70 counts those between (95, 150)
        ' and 70 alone those below (65). 150 with 95 gives 2, so both bounds count as inside.
        For Each band As Double() In {New Double() {0, 0}, New Double() {180, 0}, New Double() {180, 70}, New Double() {0, 70}, New Double() {150, 95}}
            Dim n, avg, max, min, sd As String
            data.getBGReportSTData(Today, Today, 0, "en", True, band(0), band(1), n, avg, max, min, sd)
            counts.Add(n)
        Next
        Assert.Equal({"4", "1", "2", "1", "2"}, counts)
        ' The mmol/L statistics with no bounds count the same four readings, as a Single.
        Assert.Equal(4.0F, data.getBGReportSTData_mmol(Today, Today, 0, True, 0, 0).Rows(0)("VCOU"))
        AddBPWeek()
        Dim sql As New List(Of Double)
        ' Over the systolic values 150, 120 and 85 (last argument 1), the bands pick all three,
        ' then 150 above 140, 120 between 140 and 90, and 85 below 90.
        For Each band As Integer() In {New Integer() {0, 0}, New Integer() {140, 0}, New Integer() {140, 90}, New Integer() {0, 90}}
            sql.Add(Convert.ToDouble(data.getBPReportSTData(Today, Today, Today, Today, True, True, band(0), band(1), 1).Rows(0)("VCOU")))
        Next
        Assert.Equal({3.0, 1.0, 1.0, 1.0}, sql)
        ' No diastolic value tops 300, and the empty result is expected as a row of zeros for
        ' count, average and SD, not as nulls or no row.
        Dim none As DataRow = data.getBPReportSTData(Today, Today, Today, Today, True, True, 300, 0, 2).Rows(0)
        Assert.Equal({0.0, 0.0, 0.0}, {Convert.ToDouble(none("VCOU")), Convert.ToDouble(none("VAVG")), Convert.ToDouble(none("VSD"))})
    End Sub

    <Fact>
    Public Sub IfExistComparesOneTwoOrThreeValues()
        AddUser()
        AddBP(Today, Clock(7, 0), 120, 80, 70)
        ' The lambda checks the stored 120/80/70 reading at the same user, day and time with
        ' changed values; count says how many of the three values take part.
        Dim same As Func(Of Integer, Object(), Boolean) = Function(count, values) data.ifExist(count, Params(
            {"MR_UserID", "U1", "MR_Date", Today, "MR_Time", Clock(7, 0), "MR_Value1", values(0), "MR_Value2", values(1), "MR_Value3", values(2)}))
        ' Count 1 compares only the first value, so 120 matches despite 81 and 71; count 2 adds
        ' the second value, and count 3 all three.
        Assert.True(same(1, {120, 81, 71}))
        Assert.False(same(1, {121, 80, 70}))
        Assert.False(same(2, {120, 81, 70}))
        Assert.True(same(2, {120, 80, 71}))
        Assert.False(same(3, {120, 80, 71}))
        Assert.True(same(3, {120, 80, 70}))
    End Sub

    <Fact>
    Public Sub RenamingToAnotherUsersNameIsCaught()
        AddUser("U1", "Alice")
        AddUser("U2", "Bob")
        Dim alice As Integer = Convert.ToInt32(data.getUserDataTable("U1").Rows(0)("UP_AutoID"))
        ' ifUserIDExist2 asks whether a user other than the given UP_AutoID already has the name.
        ' The user's own name gives false, the other user's name gives true even with spaces
        ' around it, and an unknown name gives false.
        Assert.False(data.ifUserIDExist2(alice, "Alice"))
        Assert.True(data.ifUserIDExist2(alice, " Bob "))
        Assert.False(data.ifUserIDExist2(alice, "Carol"))
        ' Before U3 exists, both checks of that ID are false; JobTests shows CheckNewUserID true
        ' for an existing ID.
        Assert.False(data.CheckNewUserID("U3"))
        Assert.False(data.ifUserIDExist("U3"))
        AddUser("U3", "bram")
        ' The name check ignores case: "alice" finds Alice.
        Assert.True(data.ifUserNameExist("alice"))
        Assert.Equal({"Alice", "Bob", "bram"}, data.getUserName().Rows.Cast(Of DataRow).Select(Function(r) r("UP_Name").ToString).ToArray())
    End Sub

    <Fact>
    Public Sub OnlyAUserWithoutReadingsIsDeleted()
        AddBGWeek()
        AddUser("U2", "Bob")
        ' Alice has readings and stays; Bob has none and goes.
        data.DeleteUsers("Alice")
        data.DeleteUsers("Bob")
        Assert.Equal({"Alice"}, data.getUserName().Rows.Cast(Of DataRow).Select(Function(r) r("UP_Name").ToString).ToArray())
    End Sub

    <Fact>
    Public Sub SingleValuesComeBackAsStored()
        Dim values As List(Of Object) = Profile("U1", "Alice")
        ' The index of a name plus one is the value of that pair in the flat name, value list.
        values(values.IndexOf("UP_Weight") + 1) = 68.4F
        values(values.IndexOf("UP_TargetU1") + 1) = 9.4F
        Assert.Equal(1, New GetData().AddUser(Params(values.ToArray())))
        ' 68.4F comes back as "68.4" and 9.4F as the Double 9.4, because the stub stores a Single
        ' as the Double of its decimal value.
        Assert.Equal("68.4", PublicFunction.getUserData("U1", PublicFunction.UserDataType.Weight))
        Assert.Equal(9.4, PublicFunction.getUserTarget_1("U1", PublicFunction.TargetType.UpperTarget_1))
        AddBG(Today, Clock(7, 0), 1, 169)
        AddBG(Today, Clock(8, 0), 2, 113.4F)
        ' Row 0 is the 08:00 reading, newest first, and it comes back as the Single 113.4F.
        Assert.Equal(Of Object)(113.4F, data.getBGReportData(Today, Today, 0, "en", True).Rows(0)("MR_Value1"))
        Assert.Equal("113.4", data.getBGDataString(Today, Today, 2, "en", True).Rows(0)("MR_Value1"))
        ' All five BP readings share 09:00. The systolic statistics are those of a sample: mean
        ' 612.5 / 5 = 122.5 and SD sqrt(1771 / 4) ≈ 21.04.
        For Each sys As Single In {128, 147, 92, 112.5F, 133}
            AddBP(Today, Clock(9, 0), sys, 79.2F, 70)
        Next
        Dim n, avg, max, min, sd As String
        data.getBPReportData(Today, Today, Today, Today, True, True, 0, 0, 1, n, avg, max, min, sd)
        Assert.Equal({"5", "122.50", "147.00", "92.00", "21.04"}, {n, avg, max, min, sd})
        Assert.Equal(Of Object)(79.2F, data.getBPData(Today, Today, Today, Today, True, True).Rows(0)("MR_Value2"))
    End Sub

    <Fact>
    Public Sub OnlyBGTypes00_10_20AreShown()
        AddUser()
        ' Types 10 and 20 are shown and 30 is not, so each query below is expected to find two of
        ' the three.
        AddBG(Today, Clock(7, 0), 1, 100, "10")
        AddBG(Today, Clock(8, 0), 1, 110, "20")
        AddBG(Today, Clock(9, 0), 1, 120, "30")
        Assert.Equal(2, data.getBGDataString(Today, Today, 0, "en", True).Rows.Count)
        Assert.Equal(2, data.getBGChartScatterData1(GetData.ChartGroup.MTime, Today, Today, "en", 0, True).Rows.Count)
        Assert.Equal(2.0F, data.getBGReportSTData(Today, Today, 0, True, 0, 0).Rows(0)("VCOU"))
    End Sub
End Class
