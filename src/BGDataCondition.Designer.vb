<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BGDataCondition
    Inherits System.Windows.Forms.UserControl

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.DTP_BGFrom = New System.Windows.Forms.DateTimePicker
        Me.Label3 = New System.Windows.Forms.Label
        Me.DTP_BGTo = New System.Windows.Forms.DateTimePicker
        Me.Label1 = New System.Windows.Forms.Label
        Me.SlotComboBox1 = New Teldalor.SlotComboBox
        Me.SuspendLayout()
        '
        'RadioButton1
        '
        Me.RadioButton1.Checked = True
        Me.RadioButton1.ForeColor = System.Drawing.Color.Navy
        Me.RadioButton1.Location = New System.Drawing.Point(10, 8)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(110, 24)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.TabStop = True
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.Location = New System.Drawing.Point(125, 8)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(200, 23)
        Me.ComboBox1.TabIndex = 1
        '
        'RadioButton2
        '
        Me.RadioButton2.ForeColor = System.Drawing.Color.Navy
        Me.RadioButton2.Location = New System.Drawing.Point(10, 40)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(110, 24)
        Me.RadioButton2.TabIndex = 2
        '
        'DTP_BGFrom
        '
        Me.DTP_BGFrom.Enabled = False
        Me.DTP_BGFrom.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.DTP_BGFrom.Location = New System.Drawing.Point(125, 40)
        Me.DTP_BGFrom.Name = "DTP_BGFrom"
        Me.DTP_BGFrom.Size = New System.Drawing.Size(130, 23)
        Me.DTP_BGFrom.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(262, 43)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(16, 18)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "~"
        '
        'DTP_BGTo
        '
        Me.DTP_BGTo.Enabled = False
        Me.DTP_BGTo.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.DTP_BGTo.Location = New System.Drawing.Point(285, 40)
        Me.DTP_BGTo.Name = "DTP_BGTo"
        Me.DTP_BGTo.Size = New System.Drawing.Size(130, 23)
        Me.DTP_BGTo.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.ForeColor = System.Drawing.Color.Navy
        Me.Label1.Location = New System.Drawing.Point(12, 72)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(108, 18)
        Me.Label1.TabIndex = 6
        '
        'SlotComboBox1
        '
        Me.SlotComboBox1.Location = New System.Drawing.Point(125, 69)
        Me.SlotComboBox1.Name = "SlotComboBox1"
        Me.SlotComboBox1.Size = New System.Drawing.Size(200, 25)
        Me.SlotComboBox1.TabIndex = 7
        '
        'BGDataCondition
        '
        Me.Controls.Add(Me.SlotComboBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DTP_BGTo)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.DTP_BGFrom)
        Me.Controls.Add(Me.RadioButton2)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.RadioButton1)
        Me.Name = "BGDataCondition"
        Me.Size = New System.Drawing.Size(675, 99)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents DTP_BGFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents DTP_BGTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SlotComboBox1 As Teldalor.SlotComboBox

End Class
