<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits System.Windows.Forms.Form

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
        Me.Label1 = New System.Windows.Forms.Label
        Me.LB_User = New System.Windows.Forms.ListBox
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TP_BG = New System.Windows.Forms.TabPage
        Me.TP_BP = New System.Windows.Forms.TabPage
        Me.TabControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.Navy
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 0
        '
        'LB_User
        '
        Me.LB_User.Location = New System.Drawing.Point(12, 34)
        Me.LB_User.Name = "LB_User"
        Me.LB_User.Size = New System.Drawing.Size(160, 580)
        Me.LB_User.TabIndex = 1
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TP_BG)
        Me.TabControl1.Controls.Add(Me.TP_BP)
        Me.TabControl1.Location = New System.Drawing.Point(184, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(730, 620)
        Me.TabControl1.TabIndex = 2
        '
        'TP_BG
        '
        Me.TP_BG.Name = "TP_BG"
        Me.TP_BG.TabIndex = 0
        '
        'TP_BP
        '
        Me.TP_BP.Name = "TP_BP"
        Me.TP_BP.TabIndex = 1
        '
        'MainForm
        '
        Me.ClientSize = New System.Drawing.Size(926, 644)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.LB_User)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "MainForm"
        Me.Text = "Teldalor"
        Me.TabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LB_User As System.Windows.Forms.ListBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TP_BG As System.Windows.Forms.TabPage
    Friend WithEvents TP_BP As System.Windows.Forms.TabPage

End Class
