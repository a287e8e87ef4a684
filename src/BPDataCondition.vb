''' <summary>
''' The BP report's filters: the date part as in BGDataCondition, and a time of day (RadioButton3,
''' ComboBox2; 0 = All day, no time filter) or times from/to (RadioButton4).
''' </summary>
Public Class BPDataCondition
    Public Enum DataConditionType
        DataList
    End Enum

    Dim Lang As String = PublicFunction.getGroupContext("en", "Language", My.Settings.SLang)

    Public Property ConditionType As DataConditionType

    ''' <summary>
    ''' Fills the period and time-of-day lists and the captions.
    ''' </summary>
    Public Sub addComboBoxData()
        Dim getDa As New GetData
        ComboBox1.DataSource = getDa.getLanguageItem("DateRange", Lang)
        ComboBox1.DisplayMember = "LI_Context"
        ComboBox1.ValueMember = "LI_Cde"
        ComboBox2.DataSource = getDa.getTimeRangeItem(Lang, 1)
        ComboBox2.DisplayMember = "LI_Context"
        ComboBox2.ValueMember = "LI_Cde"
        RadioButton1.Text = MainForm.rm.GetString("Condition_Period")
        RadioButton2.Text = MainForm.rm.GetString("Condition_Date")
        RadioButton3.Text = MainForm.rm.GetString("Condition_TimeRange")
        RadioButton4.Text = MainForm.rm.GetString("Condition_Time")
        BGDataCondition.setPeriod(ComboBox1, DTP_BGFrom, DTP_BGTo)
        setTimeRange()
    End Sub

    ''' <summary>
    ''' A time of day 1 to 4 sets the times to its six hours: 1 is 00:00 to 05:59, 4 is 18:00 to
    ''' 23:59. All day (0) leaves them.
    ''' </summary>
    Private Sub setTimeRange()
        Dim code As Integer = Convert.ToInt32(ComboBox2.SelectedValue)
        If code >= 1 AndAlso code <= 4 Then
            DateTimePicker1.Value = Date.Today.AddHours((code - 1) * 6)
            DateTimePicker2.Value = Date.Today.AddHours((code - 1) * 6 + 5).AddMinutes(59)
        End If
    End Sub

    Private Sub ComboBox1_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedValueChanged
        BGDataCondition.setPeriod(ComboBox1, DTP_BGFrom, DTP_BGTo)
    End Sub

    Private Sub ComboBox2_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedValueChanged
        setTimeRange()
    End Sub

    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        ComboBox1.Enabled = RadioButton1.Checked
        DTP_BGFrom.Enabled = Not RadioButton1.Checked
        DTP_BGTo.Enabled = Not RadioButton1.Checked
        If RadioButton1.Checked Then BGDataCondition.setPeriod(ComboBox1, DTP_BGFrom, DTP_BGTo)
    End Sub

    Private Sub RadioButton3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton3.CheckedChanged
        ComboBox2.Enabled = RadioButton3.Checked
        DateTimePicker1.Enabled = Not RadioButton3.Checked
        DateTimePicker2.Enabled = Not RadioButton3.Checked
        If RadioButton3.Checked Then setTimeRange()
    End Sub
End Class
