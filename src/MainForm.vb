''' <summary>
''' The main window and the start of the program: lists the users of the database and holds the BG
''' and BP report screens of the chosen user on two tabs.
''' </summary>
Public Class MainForm
    ''' <summary>
    ''' The English strings that the screens and PublicFunction show.
    ''' </summary>
    Public Shared rm As New System.Resources.ResourceManager("Teldalor.Strings", GetType(MainForm).Assembly)
    ''' <summary>
    ''' The culture the program started in; transOSDate and transOSTime format with it.
    ''' </summary>
    Public Shared OriginalCulture As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture
    ''' <summary>
    ''' The running main form.
    ''' </summary>
    Public Shared [Default] As MainForm

    Public Sub New()
        InitializeComponent()
        [Default] = Me
    End Sub

    Public Shared Sub Main()
        Application.EnableVisualStyles()
        Application.Run(New MainForm)
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label1.Text = rm.GetString("MainForm_User")
        TP_BG.Text = rm.GetString("BG")
        TP_BP.Text = rm.GetString("BP")
        Dim getDa As New GetData
        For Each dr As DataRow In getDa.getUserName().Rows
            LB_User.Items.Add(dr("UP_Name").ToString)
        Next
        If LB_User.Items.Count > 0 Then
            LB_User.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Each choice of user puts new report screens for that user on the tabs.
    ''' </summary>
    Private Sub LB_User_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LB_User.SelectedIndexChanged
        Dim user As String = New GetData().getUserID(LB_User.Text)
        ' Disposing the previous user's screens also takes them off the tabs.
        If TP_BG.Controls.Count > 0 Then TP_BG.Controls(0).Dispose()
        If TP_BP.Controls.Count > 0 Then TP_BP.Controls(0).Dispose()
        TP_BG.Controls.Add(New BGPrintReport(user))
        TP_BP.Controls.Add(New BPPrintReport(user))
    End Sub
End Class
