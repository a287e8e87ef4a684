''' <summary>
''' The BP report's filters: the dates of BGDataCondition without its slot, and a time of day
''' (RadioButton3, ComboBox2; 0 = All day, no time filter) or times from/to (RadioButton4).
''' </summary>
Public Class BPDataCondition

    ''' <summary>
    ''' Fills the period and time-of-day lists and the captions.
    ''' </summary>
    Public Overrides Sub addComboBoxData()
        MyBase.addComboBoxData()
        ComboBox2.DataSource = New GetData().getTimeRangeItem(Lang, 1)
        ComboBox2.DisplayMember = "LI_Context"
        ComboBox2.ValueMember = "LI_Cde"
        RadioButton3.Text = MainForm.rm.GetString("Condition_TimeRange")
        RadioButton4.Text = MainForm.rm.GetString("Condition_Time")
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

    Private Sub ComboBox2_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedValueChanged
        setTimeRange()
    End Sub

    Private Sub RadioButton3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton3.CheckedChanged
        ComboBox2.Enabled = RadioButton3.Checked
        DateTimePicker1.Enabled = Not RadioButton3.Checked
        DateTimePicker2.Enabled = Not RadioButton3.Checked
        If RadioButton3.Checked Then setTimeRange()
    End Sub
End Class
