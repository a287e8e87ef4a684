' Shared helpers for a desktop health-data program. They check numeric text against the decimal
' separator chosen in My.Settings, and read user targets and profile fields from the first row of
' tables returned by GetData. They convert stored glucose, ketone, blood-pressure, temperature,
' weight and height values to the display units selected in My.Settings and back again. They also
' label out-of-range readings as Lo or Hi, compute summary statistics and format dates. Most
' display conversions end in Round4To5 or myRoundFloor. The chDBValue_* methods reverse the
' chFormValue_* methods without rounding, so a round trip can drift by a fraction of a unit.
Imports System.Drawing.Printing
Imports System.Text.RegularExpressions
Imports System.Security.Permissions

''' <summary>
''' Every member except the constructor is Shared. Unit settings are read from My.Settings on each
''' call and nothing is cached, so a changed unit takes effect on the next call.
''' </summary>
Friend NotInheritable Class PublicFunction
#Region "Data Type"

#End Region
    ''' <summary>
    ''' Each getter handles only some members and returns 0 for the rest. getUserTarget handles the
    ''' first six, getUserTarget_1 handles only the _1 pair, getUserTargetFloat handles the Sys, Dia
    ''' and Thermo members, and getUserTargetF handles only UpperTarget and LowerTarget.
    ''' </summary>
    Public Enum TargetType
        UpperTarget
        LowerTarget
        UpperSysTarget
        LowerSysTarget
        UpperDiaTarget
        LowerDiaTarget
        UpperThermoTarget
        LowerThermoTarget
        UpperTarget_1
        LowerTarget_1
        UpperThermoTarget1
        LowerThermoTarget1
    End Enum
    ''' <summary>
    ''' Produced by getBGDisplay and getKetoneDisplay; setBGDisplay and setKetoneDisplay turn lo and
    ''' hi into the literal strings "Lo" and "Hi".
    ''' </summary>
    Public Enum BGDisplay
        normal
        lo
        hi
    End Enum
    ''' <summary>
    ''' Each member selects one column of the user row in getUserData; Sex is translated into a
    ''' resource string rather than returned raw.
    ''' </summary>
    Public Enum UserDataType
        Name  '名字
        Birthdat  '生日
        Sex  '性别
        Height  '身高cm
        Height1 '身高feet
        Height2 '身高inch
        Weight '体重
    End Enum


#Region "本工具的公共变量"
    Public Shared rm As System.Resources.ResourceManager
    Public Shared WorkWidth As Short = 0
    Public Shared WorkHeight As Short = 0
    ''' <summary>
    ''' canAddNew allows a new user only while the stored user count is below this value.
    ''' </summary>
    Public Shared MaxUserCount As Short = 5
#End Region

    ''' <summary>
    ''' function name: IsNumeric
    ''' Description: 判断传入的字符串能否转换为数字
    ''' </summary>
    ''' <param name="InputString">需要判断的字符串</param>
    ''' <returns>能否转换为数字的判定结果</returns>
    ''' <remarks></remarks>
    Public Shared Function IsNumeric(ByRef InputString As String) As Boolean
        ' InputString is ByRef, so the caller's variable keeps the separator rewrite even when the
        ' result is False. The parsed number itself is thrown away; only the Boolean is returned.
        Dim bRtn As Boolean = False
        Dim digits As Double
        Dim pattern As String = ""
        ' InstalledUICulture is the language the operating system was installed in, not the
        ' current thread culture used by TryParse below.
        Dim CurrentUICultureName As String = System.Globalization.CultureInfo.InstalledUICulture.TwoLetterISOLanguageName

        Try
            ' 区分小数点是点还是逗号  
            If My.Settings.SLang = 3 Or My.Settings.SLang = 4 _
                Or My.Settings.SLang = 5 Or My.Settings.SLang = 6 _
                Or My.Settings.SLang = 9 Or My.Settings.SLang = 10 _
                Or My.Settings.SLang = 11 Or My.Settings.SLang = 12 _
                Or My.Settings.SLang = 13 Or My.Settings.SLang = 14 _
                Or My.Settings.SLang = 15 Or My.Settings.SLang = 16 _
                Or My.Settings.SLang = 17 Or My.Settings.SLang = 18 _
                Or My.Settings.SLang = 19 Or My.Settings.SLang = 20 Then

                ' In comma mode, text is left untouched when the OS language is in this list;
                ' otherwise every dot becomes a comma. For example, with SLang 3 on an "en"
                ' system, "5.5" becomes "5,5".
                Select Case CurrentUICultureName.ToLower()
                    Case "es", "de", "pl", "fr", "el", "hu", "it", "nl", "pt", "ru", "cs", "tr", "uk", "et", "sv", "fi"
                    Case Else
                        InputString = InputString.Replace(".", ",")
                End Select

                ' Only digits and commas may remain, so a sign, a space, a dot or an exponent
                ' makes the check fail: "-1" and "1e3" both return False.
                pattern = "[^0-9,]"
            Else
                ' In dot mode the rule is mirrored: on a system whose language is in the list,
                ' commas become dots, and then only digits and dots are allowed.
                Select Case CurrentUICultureName.ToLower()
                    Case "es", "de", "pl", "fr", "el", "hu", "it", "nl", "pt", "ru", "cs", "tr", "uk", "et", "sv", "fi"
                        InputString = InputString.Replace(",", ".")
                    Case Else
                End Select
                pattern = "[^0-9.]"
            End If


            ' An empty string stops here as False. Nothing also ends as False, either through this
            ' comparison or through the Catch when Replace runs on it. The final parse uses the
            ' current thread culture with NumberStyles.Any.
            If InputString <> String.Empty AndAlso Not Regex.IsMatch(InputString, pattern) AndAlso Double.TryParse(
                InputString, Globalization.NumberStyles.Any, Globalization.NumberFormatInfo.CurrentInfo, digits) Then
                bRtn = True
            End If
            Return bRtn
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' function name: UintCulture
    ''' Description: 按语言设置转换传入字符串的小数点
    ''' </summary>
    ''' <param name="sVSD">需要转换的字符串</param>
    ''' <returns>转换后的字符串</returns>
    ''' <remarks></remarks>
    Friend Shared Function UintCulture(ByVal sVSD As String) As String
        ' Uses the same SLang set as IsNumeric but ignores the OS language. With SLang 3, "3.14"
        ' becomes "3,14"; with SLang 1, "3,14" becomes "3.14".
        Dim sDoub As String = sVSD

        If My.Settings.SLang = 3 Or My.Settings.SLang = 4 _
            Or My.Settings.SLang = 5 Or My.Settings.SLang = 6 _
            Or My.Settings.SLang = 9 Or My.Settings.SLang = 10 _
            Or My.Settings.SLang = 11 Or My.Settings.SLang = 12 _
            Or My.Settings.SLang = 13 Or My.Settings.SLang = 14 _
            Or My.Settings.SLang = 15 Or My.Settings.SLang = 16 _
            Or My.Settings.SLang = 17 Or My.Settings.SLang = 18 _
            Or My.Settings.SLang = 19 Or My.Settings.SLang = 20 Then
            ' 逗号
            sDoub = sVSD.Replace(".", ",")
        Else
            ' 点
            sDoub = sVSD.Replace(",", ".")
        End If

        Return sDoub

    End Function
    ''' <summary>
    ''' function name: IsWholeNumber
    ''' Description: 判断传入的字符串是否为整数
    ''' </summary>
    ''' <param name="InputString">需要判断的字符串</param>
    ''' <returns>是否为整数的判定结果</returns>
    ''' <remarks></remarks>
    Public Shared Function IsWholeNumber(ByVal InputString As String) As Boolean
        Dim bRtn As Boolean = False
        Dim digits As Double
        ' Anything other than digits fails the pattern, so signs, spaces and separators are
        ' rejected. "007" passes. Parsing into a Double means a digit string longer than Integer
        ' range still returns True.
        If InputString <> String.Empty AndAlso Not Regex.IsMatch(InputString, "[^0-9]") AndAlso Double.TryParse(InputString, Globalization.NumberStyles.Integer, Globalization.NumberFormatInfo.InvariantInfo, digits) Then
            bRtn = True
        End If
        Return bRtn
    End Function

    ''' <summary>
    '''  Name:getGroupCde
    '''  Function: 获得列表类型的值对于程序的编号
    '''  in:  Lang,List type, program type
    '''  out: LI_Cde
    ''' </summary>
    ''' <param name="Lang"></param>
    ''' <param name="LIType"></param>
    ''' <param name="Context"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getGroupCde(ByVal Lang As String, ByVal LIType As String, ByVal Context As String) As Integer
        Dim oGetData As New GetData

        ' Only the first row's LI_Cde is used. An empty result throws from Rows(0), and there is
        ' no exception handling here.
        Return Convert.ToInt32(oGetData.getCDE(Lang, LIType, Context).Rows(0)("LI_Cde"))
    End Function
    ''' <summary>
    '''  Name:getGroupContext
    '''  Function: 获得列表类型的编号对应的值
    '''  in:  Lang,List type, Cde
    '''  out: LI_Context
    ''' </summary>
    ''' <param name="Lang"></param>
    ''' <param name="LIType"></param>
    ''' <param name="Cde"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getGroupContext(ByVal Lang As String, ByVal LIType As String, ByVal Cde As Integer) As String
        Dim oGetData As New GetData

        ' Convert.ToString turns a DBNull LI_Context into an empty string; an empty result table
        ' still throws from Rows(0).
        Return Convert.ToString(oGetData.getContext(Lang, LIType, Cde).Rows(0)("LI_Context"))
    End Function

    ''' <summary>
    ''' function name: getUserTarget
    ''' Description: 取得用户上下血糖目标
    ''' </summary>
    ''' <param name="UserID">用户ID</param>
    ''' <param name="TType">目标类型</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getUserTarget(ByVal UserID As String, ByVal TType As TargetType) As Integer
        Dim oGetData As New GetData
        Dim myResult As Integer

        ' Each case runs its own getTarget query. Thermo members and the _1 members fall to Case
        ' Else and return 0.
        Select Case TType
            Case TargetType.UpperTarget
                myResult = Convert.ToInt32(oGetData.getTarget(UserID).Rows(0)("UP_TargetU"))
            Case TargetType.LowerTarget
                myResult = Convert.ToInt32(oGetData.getTarget(UserID).Rows(0)("UP_TargetL"))
            Case TargetType.UpperSysTarget
                myResult = Convert.ToInt32(oGetData.getTarget(UserID).Rows(0)("UP_Sys_TargetU"))
            Case TargetType.LowerSysTarget
                myResult = Convert.ToInt32(oGetData.getTarget(UserID).Rows(0)("UP_Sys_TargetL"))
            Case TargetType.UpperDiaTarget
                myResult = Convert.ToInt32(oGetData.getTarget(UserID).Rows(0)("UP_Dia_TargetU"))
            Case TargetType.LowerDiaTarget
                myResult = Convert.ToInt32(oGetData.getTarget(UserID).Rows(0)("UP_Dia_TargetL"))
            Case Else
                myResult = 0
        End Select
        Return myResult
    End Function
    ''' 返回float类型的数据
    Public Shared Function getUserTarget_1(ByVal UserID As String, ByVal TType As TargetType) As Double
        Dim oGetData As New GetData
        Dim myResult As Double

        Select Case TType
            Case TargetType.UpperTarget_1
                ' The cell is converted through its string form, so Convert.ToDecimal parses it
                ' with the current culture before the value is widened to Double.
                myResult = Convert.ToDecimal(oGetData.getTarget(UserID).Rows(0)("UP_TargetU1").ToString)
            Case TargetType.LowerTarget_1
                myResult = Convert.ToDecimal(oGetData.getTarget(UserID).Rows(0)("UP_TargetL1").ToString)
            Case Else
                myResult = 0
        End Select
        Return myResult
    End Function
   
    ''' <summary>
    ''' function name: getUserTargetFloat
    ''' Description: 取得用户上下血压,体温目标
    ''' </summary>
    ''' <param name="UserID">用户ID</param>
    ''' <param name="TType">目标类型</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getUserTargetFloat(ByVal UserID As String, ByVal TType As TargetType) As Single
        Dim oGetData As New GetData
        Dim myResult As Single

        ' For Sys and Dia this reads the "1"-suffixed columns, whereas getUserTarget reads the
        ' plain integer columns for the same enum members. UpperTarget and LowerTarget return 0
        ' here.
        Select Case TType
            Case TargetType.UpperSysTarget
                myResult = Convert.ToSingle(oGetData.getTarget(UserID).Rows(0)("UP_Sys_TargetU1"))
            Case TargetType.LowerSysTarget
                myResult = Convert.ToSingle(oGetData.getTarget(UserID).Rows(0)("UP_Sys_TargetL1"))
            Case TargetType.UpperDiaTarget
                myResult = Convert.ToSingle(oGetData.getTarget(UserID).Rows(0)("UP_Dia_TargetU1"))
            Case TargetType.LowerDiaTarget
                myResult = Convert.ToSingle(oGetData.getTarget(UserID).Rows(0)("UP_Dia_TargetL1"))
            Case TargetType.UpperThermoTarget
                myResult = Convert.ToSingle(oGetData.getTarget(UserID).Rows(0)("UP_ThermoTargetU"))
            Case TargetType.LowerThermoTarget
                myResult = Convert.ToSingle(oGetData.getTarget(UserID).Rows(0)("UP_ThermoTargetL"))
            Case TargetType.UpperThermoTarget1
                myResult = Convert.ToSingle(oGetData.getTarget(UserID).Rows(0)("UP_ThermoTargetU1"))
            Case TargetType.LowerThermoTarget1
                myResult = Convert.ToSingle(oGetData.getTarget(UserID).Rows(0)("UP_ThermoTargetL1"))
            Case Else
                myResult = 0
        End Select
        Return myResult
    End Function
    ''' <summary>
    ''' Reads UP_TargetU1 and UP_TargetL1, the same columns getUserTarget_1 reads, but is keyed by
    ''' UpperTarget and LowerTarget and returns a Single.
    ''' </summary>
    Public Shared Function getUserTargetF(ByVal UserID As String, ByVal TType As TargetType) As Single
        Dim oGetData As New GetData
        Dim myResult As Single

        Select Case TType
            Case TargetType.UpperTarget
                myResult = Convert.ToSingle(oGetData.getTarget(UserID).Rows(0)("UP_TargetU1"))
            Case TargetType.LowerTarget
                myResult = Convert.ToSingle(oGetData.getTarget(UserID).Rows(0)("UP_TargetL1"))
            Case Else
                myResult = 0
        End Select
        Return myResult
    End Function
    ''' <summary>
    ''' function name: getUserData
    ''' Description: 取得用户个人信息
    ''' </summary>
    ''' <param name="UserID">用户ID</param>
    ''' <param name="UType">需要取得的信息类型</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getUserData(ByVal UserID As String, ByVal UType As UserDataType) As String
        Dim myResult As String = ""
        Dim oGetData As New GetData

        ' Each call queries the user row again, and an unknown UserID throws from Rows(0).
        Select Case UType
            Case UserDataType.Name
                myResult = Convert.ToString(oGetData.getUserDataTable(UserID).Rows(0)("UP_Name"))
            Case UserDataType.Birthdat
                myResult = Convert.ToString(oGetData.getUserDataTable(UserID).Rows(0)("UP_Birthdat"))
            Case UserDataType.Sex
                ' Only the exact text "0" maps to Sex_M; any other value, including an empty or
                ' DBNull cell, maps to Sex_F.
                If Convert.ToString(oGetData.getUserDataTable(UserID).Rows(0)("UP_Sex")) = "0" Then
                    myResult = MainForm.rm.GetString("Sex_M")
                Else
                    myResult = MainForm.rm.GetString("Sex_F")
                End If
            Case UserDataType.Height
                myResult = Convert.ToString(oGetData.getUserDataTable(UserID).Rows(0)("UP_Height"))
            Case UserDataType.Height1
                myResult = Convert.ToString(oGetData.getUserDataTable(UserID).Rows(0)("UP_Height1"))
            Case UserDataType.Height2
                myResult = Convert.ToString(oGetData.getUserDataTable(UserID).Rows(0)("UP_Height2"))
            Case UserDataType.Weight
                myResult = Convert.ToString(oGetData.getUserDataTable(UserID).Rows(0)("UP_Weight"))
            Case Else
                myResult = ""
        End Select
        Return myResult
    End Function

    ''' <summary>
    ''' function name: getUserSlot
    ''' Description: 取得时段
    ''' </summary>
    ''' <param name="UserID">机号</param>
    ''' <param name="MTime">测试时间</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getUserSlot(ByVal UserID As String, ByVal MTime As Date) As Int16
        ' Builds nine boundaries: midnight, the user's seven UP_Time values and 23:59. Slot n
        ' covers the times after boundary n-1 up to and including boundary n, and slot 1 also
        ' includes midnight itself. Example: with UP_Time1 06:00 and UP_Time2 09:00, a 07:30
        ' reading is slot 2.
        Dim oGetData As New GetData
        Dim oDBobj As New DBobj
        Dim myDate As Date
        Dim dtUserInfo As DataTable
        Dim TimeArray As Date() = New Date(8) {}
        ' Hour and minute are rebuilt into a string and parsed, so the date and seconds are
        ' dropped. formatTime gives the boundaries the same treatment, so the comparisons are by
        ' time of day only.
        myDate = Convert.ToDateTime(MTime.Hour.ToString & ":" & MTime.Minute.ToString)
        dtUserInfo = oGetData.getUserDataTable(UserID)

        TimeArray(0) = Convert.ToDateTime("00:00")
        TimeArray(1) = formatTime(Convert.ToDateTime(dtUserInfo.Rows(0)("UP_Time1").ToString))
        TimeArray(2) = formatTime(Convert.ToDateTime(dtUserInfo.Rows(0)("UP_Time2").ToString))
        TimeArray(3) = formatTime(Convert.ToDateTime(dtUserInfo.Rows(0)("UP_Time3").ToString))
        TimeArray(4) = formatTime(Convert.ToDateTime(dtUserInfo.Rows(0)("UP_Time4").ToString))
        TimeArray(5) = formatTime(Convert.ToDateTime(dtUserInfo.Rows(0)("UP_Time5").ToString))
        TimeArray(6) = formatTime(Convert.ToDateTime(dtUserInfo.Rows(0)("UP_Time6").ToString))
        TimeArray(7) = formatTime(Convert.ToDateTime(dtUserInfo.Rows(0)("UP_Time7").ToString))
        TimeArray(8) = Convert.ToDateTime("23:59")


        ' The tests run in order and the first match wins, so the result depends on UP_Time1 to
        ' UP_Time7 being ascending. 0 is returned only when no range matches, which can only
        ' happen if the boundaries are out of order.
        If myDate >= TimeArray(0) AndAlso myDate <= TimeArray(1) Then Return 1
        If myDate > TimeArray(1) AndAlso myDate <= TimeArray(2) Then Return 2
        If myDate > TimeArray(2) AndAlso myDate <= TimeArray(3) Then Return 3
        If myDate > TimeArray(3) AndAlso myDate <= TimeArray(4) Then Return 4
        If myDate > TimeArray(4) AndAlso myDate <= TimeArray(5) Then Return 5
        If myDate > TimeArray(5) AndAlso myDate <= TimeArray(6) Then Return 6
        If myDate > TimeArray(6) AndAlso myDate <= TimeArray(7) Then Return 7
        If myDate > TimeArray(7) AndAlso myDate <= TimeArray(8) Then Return 8
        Return 0
    End Function
    ''' <summary>
    ''' function name: GetFormControlByName
    ''' Description: 根据TablePanel取得对应控件  Date:20120423更改上,下血压界面控件显示效果
    ''' </summary>
    ''' <param name="srcForm"></param>
    ''' <param name="strName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetFormControlByName(ByVal srcForm As TableLayoutPanel, ByVal strName As String) As DateTimePicker
        ' Searches only the panel's direct children. A matching control that is not a
        ' DateTimePicker makes DirectCast throw InvalidCastException, and no match returns
        ' Nothing.
        Dim i As Integer = 0
        Do While i < srcForm.Controls.Count
            If srcForm.Controls(i).Name = strName Then
                Return DirectCast(srcForm.Controls(i), DateTimePicker)
            End If
            i += 1
        Loop
        Return Nothing
    End Function

    ''' <summary>
    ''' 为Time格式化(dt)
    ''' </summary>
    ''' <param name="dt"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function formatTime(ByVal dt As Date) As Date
        ' Drops the date and seconds; the parsed result carries the current date, and getUserSlot
        ' relies on that for its comparisons.
        Return Convert.ToDateTime(dt.Hour.ToString & ":" & dt.Minute.ToString)
    End Function

    ''' <summary>
    ''' 是否提供更新时间
    ''' </summary>
    ''' <param name="MeterID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IfOfferUpdateTime(ByVal MeterID As String) As Boolean
        ' Only these three IDs, matched exactly and case-sensitively, return False; any other ID,
        ' including Nothing, returns True.
        Dim myResult As Boolean = False

        Select Case MeterID
            Case "TD3018"
                myResult = False
            Case "TD4222B"
                myResult = False
            Case "TD4209A"
                myResult = False
            Case Else
                myResult = True
        End Select

        Return myResult
    End Function

    ''' <summary>
    ''' 是否提供更新时级联清除数据功能.
    ''' </summary>
    ''' <param name="MeterID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IfOfferClearData(ByVal MeterID As String) As Boolean
        ' Only "TD3232" and "TD3252" return False; every other ID returns True.
        Dim myResult As Boolean = False

        Select Case MeterID
            Case "TD3232", "TD3252"
                myResult = False
            Case Else
                myResult = True
        End Select

        Return myResult
    End Function

    ''' <summary>
    ''' 根据单位血糖 转换相应显示
    ''' </summary>
    ''' <param name="IValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks> 
    Public Shared Function chFormValue_BG(ByVal IValue As Single) As Single
        ' Unit 1 passes the stored value through. Unit 2 divides by 18 and rounds to one decimal:
        ' 100 gives 5.556, shown as 5.6. Any other unit setting returns the constant 1.
        If My.Settings.SBGUnit = 1 Then
            Return IValue
        ElseIf My.Settings.SBGUnit = 2 Then
            Return Round4To5(IValue / 18)
        End If
        Return 1
    End Function

    ''' <summary>
    ''' The stored value is in tenths of a degree Celsius. Zero returns 0 straight away, so an empty
    ''' reading does not show as 32 in Fahrenheit. Example: 370 gives 37.0 in unit 1, or 98.6 in
    ''' unit 2.
    ''' </summary>
    Public Shared Function chFormValue_Thermo(ByVal IValue As Single) As Single
        If IValue = 0 Then
            Return 0
        End If

        If My.Settings.SThermoUnit = 1 Then  '体温为摄氏
            Return IValue / 10
        ElseIf My.Settings.SThermoUnit = 2 Then '体温为华氏
            Return Round4To5(CSng(IValue / 10) * 9 / 5 + 32)
        End If
        Return 1
    End Function

    ''' <summary>
    ''' Rounds to one decimal by the hundredths digit: 100 gives 37.78, shown as 37.8.
    ''' </summary>
    Public Shared Function changeThermoFtoC(ByVal IValue As Single) As Single
        Return PublicFunction.Round4To5(((IValue - 32) * 5) / 9)
    End Function

    ''' <summary>
    ''' Example: 37 gives 98.6. The result is rounded, so converting back with changeThermoFtoC can
    ''' differ in the last decimal.
    ''' </summary>
    Public Shared Function changeThermoCtoF(ByVal IValue As Single) As Single
        Return PublicFunction.Round4To5((IValue * 9) / 5 + 32)
    End Function

    ''' <summary>
    ''' Unlike chFormValue_Thermo, the input is already whole degrees Celsius and there is no zero
    ''' guard, so 0 shows as 32 in unit 2.
    ''' </summary>
    Public Shared Function ThermoValueTransfer(ByVal IValue As Single) As Single
        If My.Settings.SThermoUnit = 1 Then '体温为摄氏
            Return IValue
        ElseIf My.Settings.SThermoUnit = 2 Then '体温为华氏
            Return Round4To5(((IValue * 9) / 5) + 32)
        End If

        Return 1
    End Function

    ''' <summary>
    ''' 根据设置的血糖的单位,转换
    ''' </summary>
    ''' <param name="IValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function BGValueTransfer(ByVal IValue As Single, ByVal roundstatus As Boolean) As Single
        ' roundstatus picks half-up rounding or truncation to one decimal. Example: 100 gives 5.6
        ' when rounded and 5.5 when floored. Callers get roundstatus from getRoundStatus.
        If My.Settings.SBGUnit = 1 Then
            Return IValue
        ElseIf My.Settings.SBGUnit = 2 Then
            If roundstatus Then
                Return Round4To5(IValue / 18)
            Else
                Return myRoundFloor(IValue / 18)
            End If
        End If
        Return 1
    End Function

    ''' <summary>
    ''' 根据设置的血酮的单位,转换
    ''' </summary>
    ''' <param name="IValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function KetoneValueTransfer(ByVal IValue As Single) As Single
        ' The branch is chosen by the glucose unit setting SBGUnit, not by a ketone setting.
        ' Example for a stored 30: unit 2 gives 1.0 and unit 1 gives 10.4, both floored to one
        ' decimal.
        If My.Settings.SBGUnit = 1 Then
            Return myRoundFloor((IValue / 30) * 10.4F)
        ElseIf My.Settings.SBGUnit = 2 Then
            Return myRoundFloor(IValue / 30)
        End If
        Return 1
    End Function

    ''' <summary>
    ''' 根据mg/dl算相应mmol/L单位的值
    ''' </summary>
    ''' <param name="IValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function BGValue1(ByVal IValue As Single) As Single
        ' Always converts, whatever SBGUnit says. The result is rounded, so passing it through
        ' BGValue2 does not restore the input: 100 becomes 5.6, which comes back as about 100.8.
        Return PublicFunction.Round4To5(IValue / 18)
    End Function

    ''' <summary>
    ''' 根据mmol/L算相应mg/dl单位的值
    ''' </summary>
    ''' <param name="IValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function BGValue2(ByVal IValue As Single) As Single
        ' No rounding is applied, so the result keeps any floating-point fraction of the
        ' multiplication.
        Return IValue * 18
    End Function

    ''' <summary>
    ''' 根据单位血糖 转换相应存储数值
    ''' </summary>
    ''' <param name="IValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function chDBValue_BG(ByVal IValue As Single) As Single
        ' Reverses chFormValue_BG without rounding. A displayed 5.6 is stored as about 100.8, not
        ' the original 100.
        If My.Settings.SBGUnit = 1 Then
            Return IValue
        ElseIf My.Settings.SBGUnit = 2 Then
            Return IValue * 18
        End If
        Return 1
    End Function

    ''' <summary>
    ''' 根据单位血压 转换相应显示
    ''' </summary>
    ''' <param name="IValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function chFormValue_BP(ByVal IValue As Single, ByVal roundstatus As Boolean) As Single
        ' Unit 2 divides by 7.5. Example: 125 gives 16.67, which is 16.7 when rounded or 16.6 when
        ' floored. Any other unit setting returns 1.
        If My.Settings.SBPUnit = 1 Then
            Return IValue
        ElseIf My.Settings.SBPUnit = 2 Then
            If roundstatus Then
                Return Round4To5(CSng((IValue / 7.5)))
            Else
                Return myRoundFloor(CSng((IValue / 7.5)))
            End If
        End If
        Return 1
    End Function

    ''' <summary>
    ''' Same as the overload above with rounding always on: 120 gives 16.0.
    ''' </summary>
    Public Shared Function chFormValue_BP(ByVal IValue As Single) As Single
        If My.Settings.SBPUnit = 1 Then
            Return IValue
        ElseIf My.Settings.SBPUnit = 2 Then
            Return Round4To5(CSng((IValue / 7.5)))
        End If
        Return 1
    End Function

    ''' <summary>
    ''' 根据帕斯卡转mmhg公式 转换为相应显示
    ''' </summary>
    ''' <param name="IValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function chDBValue_BP_kpa2mmhg(ByVal IValue As Single) As Single
        ' Always converts, regardless of SBPUnit, and applies no rounding.
        Return CSng(IValue * 7.5)
    End Function

    ''' <summary>
    ''' 根据mmhg转帕斯卡公式  转换为相应显示
    ''' </summary>
    ''' <param name="IValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function chDBValue_BP_mmhg2kpa(ByVal IValue As Single) As Single
        ' Always converts and rounds to one decimal: 125 gives 16.7.
        Return PublicFunction.Round4To5(CSng(IValue / 7.5))
    End Function

    ''' <summary>
    ''' 根据单位血压 转换相应存储数值
    ''' </summary>
    ''' <param name="IValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function chDBValue_BP(ByVal IValue As Single) As Single
        ' Reverses chFormValue_BP without rounding. A displayed 16.7 is stored as about 125.25
        ' rather than 125.
        If My.Settings.SBPUnit = 1 Then
            Return IValue
        ElseIf My.Settings.SBPUnit = 2 Then
            Return CSng((IValue * 7.5))
        End If
        Return 1
    End Function

    ''' <summary>
    ''' 根据单位体重 转换相应显示
    ''' </summary>
    ''' <param name="IValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function chFormValue_Weight(ByVal IValue As Single) As Single
        ' Unit 2 divides by 0.45359 with no rounding: 70 gives about 154.32.
        If My.Settings.SWeightUnit = 1 Then
            Return IValue
        ElseIf My.Settings.SWeightUnit = 2 Then
            Return CSng((IValue / 0.45359))
        End If
        Return 1
    End Function

    ''' <summary>
    ''' 根据单位体重  转换相应存储数值
    ''' </summary>
    ''' <param name="IValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function chDBValue_Weight(ByVal IValue As Single) As Single
        ' Unit 1 rounds to one decimal before storing, but unit 2 multiplies without rounding:
        ' 154.3 gives about 69.99.
        If My.Settings.SWeightUnit = 1 Then
            Return PublicFunction.Round4To5(IValue)
        ElseIf My.Settings.SWeightUnit = 2 Then
            Return CSng((IValue * 0.45359))
        End If
        Return 1
    End Function

    ''' <summary>
    ''' 根据单位身高 转换相应显示
    ''' </summary>
    ''' <param name="IValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function chFormValue_Height_Feet(ByVal IValue As Single) As Single
        ' Stored height is in centimetres, and both branches floor to a whole number. In feet
        ' mode, the whole inches are taken once: 175 cm is about 68.9 inches, 68, and shows as 5.
        If My.Settings.SHeightUnit = 1 Then
            Return PublicFunction.my_NON_FLOAT_Round(IValue)
        ElseIf My.Settings.SHeightUnit = 2 Then
            Return Fix(PublicFunction.my_NON_FLOAT_Round(CSng((IValue / 2.54))) / 12)
        End If
        Return 1
    End Function

    ''' <summary>
    ''' Takes the remainder of the same whole-inch count used by chFormValue_Height_Feet: 175 cm is
    ''' 68 inches, and 68 Mod 12 is 8, so the display is 5 ft 8 in.
    ''' </summary>
    Public Shared Function chFormValue_Height_Inch(ByVal IValue As Single) As Single
        If My.Settings.SHeightUnit = 1 Then
            Return PublicFunction.my_NON_FLOAT_Round(IValue)
        ElseIf My.Settings.SHeightUnit = 2 Then
            Return PublicFunction.my_NON_FLOAT_Round(CSng((IValue / 2.54))) Mod 12
        End If
        Return 1
    End Function

    ''' <summary>
    ''' 根据单位身高 转换相应存储数值
    ''' </summary>
    ''' <param name="IValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function chDBValue_Height(ByVal IValue As Single, ByVal IValue2 As Single) As Single
        ' In unit 2, IValue is feet and IValue2 is inches; unit 1 ignores IValue2. Example: 5 ft 8
        ' in gives 172.72 cm, so a stored 175 does not survive a display-and-save round trip.
        If My.Settings.SHeightUnit = 1 Then
            Return IValue
        ElseIf My.Settings.SHeightUnit = 2 Then
            Return CSng(((IValue * 12) * 2.54) + (IValue2 * 2.54))
        End If
        Return 1
    End Function

    ''' <summary>
    ''' Rounds to tenths by the hundredths digit in Single arithmetic, then floors to a whole
    ''' number. The rounding only matters when it crosses an integer: 67.96 becomes 68.0 and then
    ''' 68, while 67.94 becomes 67.9 and then 67.
    ''' </summary>
    Public Shared Function my_NON_FLOAT_Round(ByVal m As Single) As Single
        Dim y, t As Single
        Dim coverTo100 As Single = Fix(m * 100)
        Dim coverTo10 As Single = Fix(m * 10)
        t = coverTo10 * 10
        Dim cal As Single = coverTo100 - t
        If (cal > 4) Then
            y = (coverTo10 + 1) / 10
        Else
            y = coverTo10 / 10
        End If
        Return Math.Floor(y)
    End Function

    ''' <summary>
    ''' 截断 只留一位小数
    ''' </summary>
    ''' <param name="m"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function myRound(ByVal m As Single) As Single
        ' Fix truncates toward zero, so 5.59 gives 5.5 and -5.59 gives -5.5.
        Dim x, y As Single
        x = Fix((m * 10))
        y = x / 10

        Return y
    End Function

    ''' <summary>
    ''' CDec keeps about seven significant digits of the Single, so 5.6, whose binary form is just
    ''' below 5.6, still floors to 5.6 rather than 5.5. Math.Floor goes toward negative infinity, so
    ''' -5.55 gives -5.6.
    ''' </summary>
    Public Shared Function myRoundFloor(ByVal m As Single) As Single
        ' 追加截断 2012/06/27
        Dim a As Decimal = CDec(m)

        a *= 10
        a = Math.Floor(a)
        a /= 10

        Return CSng(a)
    End Function
    ''' <summary>
    ''' 按百分位向上取一位小数
    ''' </summary>
    ''' <param name="m"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function myRound2(ByVal m As Single) As Single
        ' Rounds up to the next tenth whenever the hundredths are not zero. Example: 5.51 gives
        ' 551, whose last digit is not zero, so 56 becomes 5.6; 5.50 gives 550, so it stays at
        ' 5.5.
        Dim x, y As Single
        Dim a As Single = Round4To5(m * 100)
        If (a Mod 10 = 0) Then
            x = Fix((m * 10))
        Else
            x = Fix(((m * 10) + 1))
        End If
        y = x / 10

        Return y
    End Function

    ''' <summary>
    ''' Looks only at the hundredths digit and ignores any digits after it: 5.549 gives 5.5 and 5.55
    ''' gives 5.6. For negative values di is never above 4, so -5.56 truncates to -5.5. Converting
    ''' to Decimal first avoids binary error such as 5.55 being held as 5.5499999.
    ''' </summary>
    Public Shared Function Round4To5(ByVal m As Single) As Single
        Dim temp As Decimal = System.Convert.ToDecimal(m)
        Dim x, z, tenths As Decimal
        z = (System.Decimal.Truncate(temp * 100))
        tenths = System.Decimal.Truncate(temp * 10)
        x = tenths * 10
        Dim y As Decimal
        Dim di As Decimal = z - x
        If di > 4 Then
            y = (tenths + 1) / 10
        Else
            y = tenths / 10
        End If
        Return CSng(y)
    End Function

    ''' <summary>
    ''' 第一次登陆
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function showAddNew() As Boolean
        Dim oGetData As New GetData

        ' True only when GetData reports no earlier login; callers use it to decide whether to
        ' open the add-user screen.
        If oGetData.ifFirstLogin() Then
            'never login,no data, at this meter!
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' 检查是否可以创建新用户
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function canAddNew() As Boolean
        Dim oGetData As New GetData
        Dim userNum As Int16
        userNum = oGetData.getUserNum()
        ' The comparison is strictly less than MaxUserCount, so with a limit of 5 a sixth user is
        ' refused.
        If userNum < PublicFunction.MaxUserCount Then
            'need add new user
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns its argument unchanged.
    ''' </summary>
    Public Shared Function objMetter(ByVal MNo As Int16) As Int16
        Return MNo
    End Function

    ''' <summary>
    ''' 检查是否超限
    ''' </summary>
    ''' <param name="strContent"></param>
    ''' <param name="MinV"></param>
    ''' <param name="MaxV"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CheckTypeAndRange2(ByVal strContent As String, ByVal MinV As Single, ByVal MaxV As Single) As Boolean
        ' Both bounds are inclusive. Convert.ToSingle parses with the current culture and throws
        ' FormatException on non-numeric text, while Nothing converts to 0, so callers are
        ' expected to check the text with IsNumeric first.
        Dim ISR As Single

        ISR = Convert.ToSingle(strContent)
        If (ISR >= MinV) AndAlso (ISR <= MaxV) Then
            Return True
        End If
        Return False
    End Function



    ''' <summary>
    ''' 获取操作系统时间格式
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getOSDateFormat() As String
        ' Escapes each "/" so it prints as a literal slash instead of the culture's date
        ' separator: "M/d/yyyy" becomes "M\/d\/yyyy".
        Return MainForm.OriginalCulture.DateTimeFormat.ShortDatePattern.ToString().Replace("/", "\/")
    End Function

    Public Shared Function getOSTimeFormat() As String
        ' A fixed 24-hour pattern with the AM/PM designator in front; in cultures with no
        ' designator, "tt" renders as nothing.
        Return "tt HH:mm"
    End Function

    ''' <summary>
    ''' 获得血糖状态
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getBGDisplay(ByVal value As Single) As BGDisplay
        ' Compared in the stored unit, before any unit conversion. Exactly 20 and exactly 600
        ' count as normal.
        If value < 20 Then
            Return BGDisplay.lo
        End If

        If value > 600 Then
            Return BGDisplay.hi
        End If

        Return BGDisplay.normal
    End Function

    Public Shared Function getKetoneDisplay(ByVal value As Single) As BGDisplay
        ' Same idea as getBGDisplay with bounds 3 and 240, both counted as normal.
        If value < 3 Then
            Return BGDisplay.lo
        End If

        If value > 240 Then
            Return BGDisplay.hi
        End If

        Return BGDisplay.normal
    End Function

    ''' <summary>
    ''' 带单位转换的BG取得
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function setBGDisplay(ByVal value As Single, ByVal roundstatus As Boolean) As String
        ' Classifies the raw stored value first, so 700 shows "Hi" in either unit. Otherwise the
        ' converted value is shown: 100 in unit 2 without rounding gives "5.5", written with the
        ' current culture's decimal separator.
        Dim displayState As BGDisplay

        displayState = getBGDisplay(value)

        Select Case displayState
            Case BGDisplay.lo
                Return "Lo"
            Case BGDisplay.hi
                Return "Hi"
            Case Else
                Return BGValueTransfer(value, roundstatus).ToString
        End Select
    End Function

    ''' <summary>
    ''' The Lo and Hi limits come from getKetoneDisplay, and normal values go through
    ''' KetoneValueTransfer.
    ''' </summary>
    Public Shared Function setKetoneDisplay(ByVal value As Single) As String
        Dim displayState As BGDisplay

        displayState = getKetoneDisplay(value)

        Select Case displayState
            Case BGDisplay.lo
                Return "Lo"
            Case BGDisplay.hi
                Return "Hi"
            Case Else
                Return KetoneValueTransfer(value).ToString
        End Select
    End Function

    ''' <summary>
    ''' 获取设备是否设置为四舍五入.
    ''' </summary>
    ''' <param name="meterID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getRoundStatus(ByVal meterID As String) As Boolean
        ' Only IDs whose first six characters are "TD3261", compared case-insensitively, return
        ' True. An ID shorter than six characters, or Nothing, throws inside the Try and gives
        ' False.
        Try
            If (meterID.Substring(0, 6).ToUpper = "TD3261") Then
                Return True
            End If

            Return False
        Catch
            Return False
        End Try

    End Function

    ''' <summary>
    ''' 根据单位血糖 转换相应显示
    ''' </summary>
    ''' <param name="IValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks> 
    Public Shared Function chFormValue_BG(ByVal IValue As Single, ByVal roundstatus As Boolean) As Single
        ' Same conversion as BGValueTransfer: roundstatus chooses half-up rounding or truncation
        ' to one decimal.
        If My.Settings.SBGUnit = 1 Then
            Return IValue
        ElseIf My.Settings.SBGUnit = 2 Then
            If roundstatus Then
                Return Round4To5(IValue / 18)
            Else
                Return myRoundFloor(IValue / 18)
            End If
        End If
        Return 1
    End Function

    Public Shared Function getBGUnit() As Integer

        Return My.Settings.SBGUnit

    End Function


    Public Shared Sub setDateTimePickerFormat(ByVal DTP As DateTimePicker)

    End Sub
    ''' <summary>
    ''' 2010-03-03 s
    ''' </summary>
    ''' <param name="list"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Structure Statistics
        ''' <summary>
        ''' Count is a Single so every field of the structure shares one type.
        ''' </summary>
        Public AVG As Single
        Public MAX As Single
        Public MIN As Single
        Public Count As Single
        Public STD As Single
    End Structure
    ''' <summary>
    ''' The caller's list is sorted in place. An empty list, or Nothing (whose Count throws and is
    ''' caught), gives all zeros. Because the fields are filled only at the end, an exception
    ''' part-way through also leaves all zeros.
    ''' </summary>
    Public Shared Function calStatistics(ByVal list As List(Of Single)) As Statistics
        Dim myResult As New Statistics()
        Dim allValue As Single = 0
        Dim totalvalue As Double = 0
        Dim average As Single = 0

        myResult.AVG = 0
        myResult.Count = 0
        myResult.MAX = 0
        myResult.MIN = 0
        myResult.STD = 0

        Try
            If list.Count > 0 Then
                list.Sort()

                ' The running sum is rounded to one decimal after each addition, so the average is
                ' based on the rounded sum. The average itself is not rounded.
                For Each value As Single In list
                    allValue += value
                    allValue = Round4To5(allValue)
                Next

                average = allValue / list.Count

                ' Sample standard deviation with n-1 in the divisor. Example: 5, 6 and 7 give an
                ' average of 6 and a deviation of the square root of 2/2, which is 1. A single
                ' value leaves STD at 0.
                If list.Count > 1 Then
                    For Each value As Single In list
                        Dim difference As Single = value - average
                        totalvalue += Math.Pow(difference, 2)
                    Next
                    totalvalue = Math.Sqrt(totalvalue / (list.Count - 1))
                End If


                myResult.AVG = average
                myResult.MAX = list.Item(list.Count - 1)
                myResult.MIN = list.Item(0)
                myResult.Count = list.Count
                myResult.STD = CSng(totalvalue)
            End If
        Catch

        End Try
        Return myResult
    End Function

    ''' <summary>
    ''' 转为操作系统指定的格式
    ''' </summary>
    ''' <param name="Date"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function transOSDate(ByVal [Date] As Object) As String
        ' Values that cannot convert, such as DBNull, give an empty string. Nothing converts to
        ' DateTime.MinValue and is formatted rather than blanked.
        Dim dateString As String

        Try
            dateString = Convert.ToDateTime([Date]).ToString(PublicFunction.getOSDateFormat(), MainForm.OriginalCulture)
        Catch
            dateString = ""
        End Try

        Return dateString
    End Function

    ''' <summary>
    ''' Same handling as transOSDate, using the fixed time pattern and the original culture's AM/PM
    ''' designator.
    ''' </summary>
    Public Shared Function transOSTime(ByVal Time As Object) As String
        Dim timeString As String

        Try
            timeString = Convert.ToDateTime(Time).ToString(PublicFunction.getOSTimeFormat(), MainForm.OriginalCulture)
        Catch
            timeString = ""
        End Try
        Return timeString
    End Function
    ''' <summary>
    ''' Keeps at most two digits after the first "." (or the first "," when there is no dot); digits
    ''' are cut, not rounded. "1.23456" gives "1.23". With fewer than two digits after the
    ''' separator, as in "1.2", Substring throws and the input is returned unchanged. Nothing
    ''' throws, because IndexOf runs outside the Try.
    ''' </summary>
    Friend Shared Function stringDecimal(ByVal Stdev As String) As String
        Dim tempStr As String = Stdev, tempNo As Integer = -1
        tempNo = Stdev.IndexOf("."c)
        If tempNo = -1 Then
            tempNo = Stdev.IndexOf(","c)
        End If

        If tempNo <> -1 Then
            Try
                tempStr = Stdev.Substring(0, tempNo + 3)
            Catch
            End Try
        End If
        Return tempStr
    End Function
    Public Sub New()
    End Sub
End Class
