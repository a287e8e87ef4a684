''' <summary>
''' The branches of PublicFunction that the number, unit and display jobs rest on.
''' </summary>
Public Class PublicFunctionRuleTests
    Inherits DatabaseTest

    ''' <summary>
    ''' With language setting 3 the decimal separator flips: before it a comma input fails, and
    ''' after it a dot input passes and comes back through the ByRef argument with a comma.
    ''' </summary>
    <Fact>
    Public Sub CommaLanguagesTakeCommasAndDotLanguagesDots()
        Dim typed As String = "5,5"
        Assert.False(PublicFunction.IsNumeric(typed))
        My.Settings.SLang = 3
        typed = "5.5"
        Assert.True(PublicFunction.IsNumeric(typed))
        Assert.Equal("5,5", typed)
        ' Negative input fails IsNumeric, and IsWholeNumber rejects it too, so neither accepts a
        ' sign.
        typed = "-1"
        Assert.False(PublicFunction.IsNumeric(typed))
        Assert.Equal("5,5", PublicFunction.UintCulture("5.5"))
        Assert.False(PublicFunction.IsWholeNumber("-3"))
    End Sub

    <Fact>
    Public Sub SecondUnitsConvertForDisplayAndStorage()
        My.Settings.SBGUnit = 2
        My.Settings.SBPUnit = 2
        My.Settings.SWeightUnit = 2
        My.Settings.SHeightUnit = 2
        My.Settings.SThermoUnit = 2
        ' 100 mg/dL is about 5.55 mmol/L. With no flag or with True it rounds to 5.6, and with
        ' False it is cut to 5.5. Storing 5.6 multiplies by 18 to give 100.8.
        Assert.Equal(5.6F, PublicFunction.chFormValue_BG(100))
        Assert.Equal(5.5F, PublicFunction.BGValueTransfer(100, False))
        Assert.Equal(5.6F, PublicFunction.chFormValue_BG(100, True))
        Assert.Equal(100.8F, PublicFunction.chDBValue_BG(5.6F), 3)
        ' 125 mmHg is about 16.66 kPa, so True rounds it to 16.7 and False cuts it to 16.6.
        ' Storing 16 kPa goes back to 120 mmHg.
        Assert.Equal(16.7F, PublicFunction.chFormValue_BP(125, True))
        Assert.Equal(16.6F, PublicFunction.chFormValue_BP(125, False))
        Assert.Equal(120.0F, PublicFunction.chDBValue_BP(16))
        Assert.Equal(154.32F, PublicFunction.chFormValue_Weight(70), 2)
        ' Height splits into whole feet and inches. 175 cm (about 68.9 in) gives 5 ft 8, but 182.8
        ' cm (about 71.97 in) carries over into 6 ft 0.
        Assert.Equal(5.0F, PublicFunction.chFormValue_Height_Feet(175))
        Assert.Equal(8.0F, PublicFunction.chFormValue_Height_Inch(175))
        Assert.Equal({4.0F, 11.0F}, {PublicFunction.chFormValue_Height_Feet(152), PublicFunction.chFormValue_Height_Inch(152)})
        Assert.Equal({5.0F, 11.0F}, {PublicFunction.chFormValue_Height_Feet(181.61F), PublicFunction.chFormValue_Height_Inch(181.61F)})
        Assert.Equal({6.0F, 0.0F}, {PublicFunction.chFormValue_Height_Feet(182.8F), PublicFunction.chFormValue_Height_Inch(182.8F)})
        Assert.Equal(175.26F, PublicFunction.chDBValue_Height(5, 9), 2)
        ' chFormValue_Thermo reads tenths of a degree (365 is 36.5 °C, which is 97.7 °F), yet 0
        ' stays 0. ThermoValueTransfer takes whole degrees, so 37 gives 98.6.
        Assert.Equal(97.7F, PublicFunction.chFormValue_Thermo(365))
        Assert.Equal(0.0F, PublicFunction.chFormValue_Thermo(0))
        Assert.Equal(98.6F, PublicFunction.ThermoValueTransfer(37))
        Assert.Equal(1.5F, PublicFunction.KetoneValueTransfer(45))
        Assert.Equal("5.5", PublicFunction.setBGDisplay(100, False))
    End Sub

    <Fact>
    Public Sub ReadingsOutsideTheMeterRangeShowAsLoAndHi()
        ' The meter range 20 to 600 is inclusive at both ends, and only values past it turn into
        ' text.
        Assert.Equal({"Lo", "20", "600", "Hi"}, {PublicFunction.setBGDisplay(19, True), PublicFunction.setBGDisplay(20, True), PublicFunction.setBGDisplay(600, True), PublicFunction.setBGDisplay(601, True)})
        Assert.Equal({"Lo", "Hi"}, {PublicFunction.setKetoneDisplay(2), PublicFunction.setKetoneDisplay(241)})
    End Sub

    <Fact>
    Public Sub StatisticsOfNoOrOneValue()
        ' An empty list and Nothing both give all-zero statistics instead of failing.
        Dim none As PublicFunction.Statistics = PublicFunction.calStatistics(New List(Of Single))
        Assert.Equal({0.0F, 0.0F, 0.0F, 0.0F, 0.0F}, {none.Count, none.AVG, none.MAX, none.MIN, none.STD})
        Assert.Equal(0.0F, PublicFunction.calStatistics(Nothing).Count)
        ' A single value has a standard deviation of 0.
        Dim one As PublicFunction.Statistics = PublicFunction.calStatistics(New List(Of Single) From {7.5F})
        Assert.Equal({1.0F, 7.5F, 0.0F}, {one.Count, one.AVG, one.STD})
        ' AVG is rounded to one decimal, so two readings of 1.26 average 1.3.
        Assert.Equal(1.3F, PublicFunction.calStatistics(New List(Of Single) From {1.26F, 1.26F}).AVG)
    End Sub
End Class
