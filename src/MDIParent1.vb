Imports Fennoren.Win.DShopaid
Imports Fennoren.Win.DShopaid.Helper

Public Class MDIParent1

    Private Sec As Secure
    Private OrgInf As Secure.OrgInfo
    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        ' Each click opens a new settings window; an existing one is not reused.
        Dim rpsetting As New ReportsPrintSettings
        rpsetting.WindowState = FormWindowState.Maximized
        rpsetting.MdiParent = Me
        rpsetting.Show()
    End Sub

    Private Sub MDIParent1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Util.AppPath = Environment.CurrentDirectory
        Util.ServerIP = "dbserver.example\sqlexpress"
        Util.Database = "deve"
        Util.TerminalNo = 1
        Util.RoleID = 1
        Util.UserName = "user1"
        Util.LoginName = Util.UserName
        ' The connection is opened here and left open; the organisation details below are read
        ' through it.
        Util.UserCon = Util.GetConnection
        Util.UserCon.Open()
        Sec = New Secure
        OrgInf = Sec.GetOrgInformation(Util.UserCon)
        Util.SaveOrgDetails(OrgInf)
        Me.WindowState = FormWindowState.Maximized
    End Sub
End Class
