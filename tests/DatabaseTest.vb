''' <summary>
''' Each test starts from a fresh database made from the shipped schema, with the unit settings at
''' 1; the helpers write through GetData as the program does.
''' </summary>
Public MustInherit Class DatabaseTest
    Implements IDisposable

    Protected Shared ReadOnly Today As Date = Date.Today

    Protected Sub New()
        ResetSettings()
        Dim file As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(DatabaseTest).Assembly.Location), "TeldalorData", "Result.teldalor")
        If IO.File.Exists(file) Then IO.File.Delete(file)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ResetSettings()
    End Sub

    Private Shared Sub ResetSettings()
        My.Settings.SLang = 1
        My.Settings.SBGUnit = 1
        My.Settings.SBPUnit = 1
        My.Settings.SHeightUnit = 1
        My.Settings.SWeightUnit = 1
        My.Settings.SThermoUnit = 1
    End Sub

    ''' <summary>
    ''' A parameter collection from name, value pairs, in the order given.
    ''' </summary>
    Protected Shared Function Params(ByVal ParamArray nameValues() As Object) As OleDb.OleDbParameterCollection
        Dim cmd As New OleDb.OleDbCommand()
        For i As Integer = 0 To nameValues.Length - 1 Step 2
            cmd.Parameters.AddWithValue(CStr(nameValues(i)), nameValues(i + 1))
        Next
        Return cmd.Parameters
    End Function

    Protected Shared Function Clock(ByVal hour As Integer, ByVal minute As Integer) As Date
        Return New Date(1899, 12, 30, hour, minute, 0)
    End Function

    ''' <summary>
    ''' The profile in AddUser's order: BG target 70 to 180 mg/dL (3.9 to 10 mmol/L), sys 90 to 140,
    ''' dia 60 to 90, slot boundaries 07:00, 09:00, 11:00, 14:00, 17:00, 20:00, 22:00.
    ''' </summary>
    Protected Shared Function Profile(ByVal userID As String, ByVal name As String) As List(Of Object)
        Return New List(Of Object) From {"UP_UserID", userID, "UP_Name", name, "UP_Birthdat", New Date(1970, 5, 1), "UP_Sex", 1,
            "UP_Height", 165, "UP_Height1", 5, "UP_Height2", 5, "UP_Weight", 60, "UP_TargetU", 180, "UP_TargetU1", 10.0,
            "UP_TargetL", 70, "UP_TargetL1", 3.9, "UP_Time1", Clock(7, 0), "UP_Time2", Clock(9, 0), "UP_Time3", Clock(11, 0),
            "UP_Time4", Clock(14, 0), "UP_Time5", Clock(17, 0), "UP_Time6", Clock(20, 0), "UP_Time7", Clock(22, 0),
            "UP_Sys_TargetU", 140, "UP_Sys_TargetL", 90, "UP_Dia_TargetU", 90, "UP_Dia_TargetL", 60,
            "UP_Sys_TargetU1", 18.7, "UP_Sys_TargetL1", 12.0, "UP_Dia_TargetU1", 12.0, "UP_Dia_TargetL1", 8.0,
            "UP_ThermoTargetU", 375, "UP_ThermoTargetL", 360, "UP_ThermoTargetU1", 99.5, "UP_ThermoTargetL1", 96.8}
    End Function

    Protected Shared Sub AddUser(Optional ByVal userID As String = "U1", Optional ByVal name As String = "Alice")
        Assert.Equal(1, New GetData().AddUser(Params(Profile(userID, name).ToArray())))
    End Sub

    Protected Shared Sub AddBG(ByVal day As Date, ByVal time As Date, ByVal slot As Integer, ByVal value As Single, Optional ByVal bgType As String = "00", Optional ByVal projCode As String = "TD3261")
        Assert.Equal(1, New GetData().AddResult(Params("MR_UserID", "U1", "MR_Date", day, "MR_Time", time, "MR_Slot", slot, "MR_Type", 1,
            "MR_Value1", value, "MR_Value2", 0, "MR_Value3", 0, "MR_BGType", bgType, "MR_Note", "", "MR_Now", Date.Now, "MR_MProjCode", projCode)))
    End Sub

    Protected Shared Sub AddBP(ByVal day As Date, ByVal time As Date, ByVal sys As Single, ByVal dia As Single, ByVal pulse As Integer)
        Assert.Equal(1, New GetData().AddBPData(Params("MR_UserID", "U1", "MR_Date", day, "MR_Time", time, "MR_Type", 2,
            "MR_Value1", sys, "MR_Value2", dia, "MR_Value3", pulse, "MR_Note", "")))
    End Sub

    ''' <summary>
    ''' Alice's BG readings of the last days: 95 and 190 three days ago, 65 two days ago, 150 today.
    ''' </summary>
    Protected Shared Sub AddBGWeek()
        AddUser()
        AddBG(Today.AddDays(-3), Clock(6, 30), 1, 95)
        AddBG(Today.AddDays(-3), Clock(12, 30), 4, 190)
        AddBG(Today.AddDays(-2), Clock(6, 45), 1, 65)
        AddBG(Today, Clock(8, 10), 2, 150)
    End Sub

    ''' <summary>
    ''' Alice's BP readings: 150/95/72 at 07:00 three days ago, 120/80/66 at 19:00 two days ago,
    ''' 85/55/80 at 08:00 today.
    ''' </summary>
    Protected Shared Sub AddBPWeek()
        AddUser()
        AddBP(Today.AddDays(-3), Clock(7, 0), 150, 95, 72)
        AddBP(Today.AddDays(-2), Clock(19, 0), 120, 80, 66)
        AddBP(Today, Clock(8, 0), 85, 55, 80)
    End Sub

    ''' <summary>
    ''' The main window shown, as the program starts it, with the tab of the report screen shown too.
    ''' </summary>
    Protected Shared Function OpenMain(ByVal tab As Integer) As MainForm
        Dim f As New MainForm
        f.Show()
        f.TabControl1.SelectedIndex = tab
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>
    ''' Clicks the OK picture of a report screen and returns the report that the viewer shows; the
    ''' viewer is closed from a timer.
    ''' </summary>
    Protected Shared Function ClickOK(ByVal button As PictureBox) As CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim shown As CrystalDecisions.CrystalReports.Engine.ReportDocument = Nothing
        CloseDialogs(Function() GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(button, {EventArgs.Empty}),
                     Sub(f) If TypeOf f Is ReportViewForm Then shown = CType(CType(f, ReportViewForm).CrystalReportViewer1.ReportSource, CrystalDecisions.CrystalReports.Engine.ReportDocument))
        Return shown
    End Function

    ''' <summary>
    ''' Runs the call while a timer closes every window it opens (a viewer or a MessageBox), after
    ''' handing each one to seen.
    ''' </summary>
    Protected Shared Function CloseDialogs(Of T)(ByVal run As Func(Of T), Optional ByVal seen As Action(Of Form) = Nothing) As T
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                       If seen IsNot Nothing Then seen(f)
                                       If Not TypeOf f Is MainForm Then f.Close()
                                   Next
                               End Sub
        timer.Start()
        Try
            Return run()
        Finally
            timer.Dispose()
        End Try
    End Function

    Protected Shared Function Param(ByVal report As CrystalDecisions.CrystalReports.Engine.ReportDocument, ByVal name As String) As Object
        Return report.ParameterValues.Find(Function(p) p.Key = name).Value
    End Function

    Protected Shared Function Rows(ByVal report As CrystalDecisions.CrystalReports.Engine.ReportDocument) As DataTable
        Return report.DataSource.Tables("DataResult")
    End Function
End Class
