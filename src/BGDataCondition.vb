''' <summary>
''' The BG report's filters: a period (RadioButton1, ComboBox1; 5 = All, no date filter) or dates
''' from/to (RadioButton2), and a slot (0 = all slots).
''' </summary>
Public Class BGDataCondition
    Public Enum DataConditionType
        DataList
    End Enum

    Protected Lang As String = PublicFunction.getGroupContext("en", "Language", My.Settings.SLang)

    Public Property ConditionType As DataConditionType

    ''' <summary>
    ''' Fills the period and slot lists and the captions.
    ''' </summary>
    Public Overridable Sub addComboBoxData()
        Dim getDa As New GetData
        ComboBox1.DataSource = getDa.getLanguageItem("DateRange", Lang)
        ComboBox1.DisplayMember = "LI_Context"
        ComboBox1.ValueMember = "LI_Cde"
        SlotComboBox1.ComboBox1.DataSource = getDa.getSlotItem(Lang, 1)
        SlotComboBox1.ComboBox1.DisplayMember = "LI_Context"
        SlotComboBox1.ComboBox1.ValueMember = "LI_Cde"
        RadioButton1.Text = MainForm.rm.GetString("Condition_Period")
        RadioButton2.Text = MainForm.rm.GetString("Condition_Date")
        Label1.Text = MainForm.rm.GetString("Condition_Slot")
        setPeriod()
    End Sub

    ''' <summary>
    ''' A period of 1 to 4 (the last 7, 30, 60 or 90 days) sets the dates to today less that period,
    ''' and today. All (5) leaves them.
    ''' </summary>
    Private Sub setPeriod()
        Dim days As Integer() = {0, 7, 30, 60, 90}
        Dim code As Integer = Convert.ToInt32(ComboBox1.SelectedValue)
        If code >= 1 AndAlso code <= 4 Then
            DTP_BGTo.Value = Date.Today
            DTP_BGFrom.Value = Date.Today.AddDays(-days(code))
        End If
    End Sub

    Private Sub ComboBox1_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedValueChanged
        setPeriod()
    End Sub

    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        ComboBox1.Enabled = RadioButton1.Checked
        DTP_BGFrom.Enabled = Not RadioButton1.Checked
        DTP_BGTo.Enabled = Not RadioButton1.Checked
        If RadioButton1.Checked Then setPeriod()
    End Sub
End Class
