' Sets up the shop application's main window and opens a report settings screen from it. On load,
' the database and user details from the application settings are stored on the shared Util
' helper, a connection is opened, and the organisation details read through Secure are saved back
' through Util. The menu handler then builds the parameters for the report settings screen and
' shows it inside this window.
Imports Fennoren.Win.DShopaid
Imports Fennoren.Win.DShopaid.Helper

Public Class MDIParent1

    Private Sec As Secure
    Private OrgInf As Secure.OrgInfo
    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        Dim rpsetting As New ReportsPrintSettings
        rpsetting.WindowState = FormWindowState.Maximized
        ' Hands on the report that the settings name, as a report screen would: its parameters
        ' as name=value pairs, and as caption/value rows of the first parameter sheet, ending in
        ' the screen's button row.
        rpsetting.Reportid = My.Settings.ReportId
        rpsetting.selectmode = My.Settings.SelectMode
        ' Each pair in My.Settings.ReportParams is separated by ";" and split at its first "="
        ' only, so "a=b=c" gives the name "a" and the value "b=c".
        rpsetting.ReportParams = New MyParameterCollection
        ' Three separate grids are created, but only the first is filled below.
        rpsetting.inputparam1 = ParamSpread()
        rpsetting.inputparam2 = ParamSpread()
        rpsetting.inputparam3 = ParamSpread()
        For Each Pair As String In Split(My.Settings.ReportParams, ";")
            Dim NameValue() As String = Split(Pair, "=", 2)
            rpsetting.ReportParams.Add(New MyParameter(NameValue(0), NameValue(1)))
            With rpsetting.inputparam1.ActiveSheet
                .RowCount += 1
                .Cells(.RowCount - 1, 0).Text = NameValue(0)
                .Cells(.RowCount - 1, 1).Text = NameValue(1)
            End With
        Next
        ' The extra last row stays empty in column 0 and gets a button cell in column 1.
        With rpsetting.inputparam1.ActiveSheet
            .RowCount += 1
            .Cells(.RowCount - 1, 1).CellType = New FarPoint.Win.Spread.CellType.ButtonCellType
        End With
        rpsetting.MdiParent = Me
        rpsetting.Show()
    End Sub

    Private Function ParamSpread() As FarPoint.Win.Spread.FpSpread
        ' Each grid gets its own sheet, and ActiveSheet is then set to two columns for the caption
        ' and the value.
        Dim Spread As New FarPoint.Win.Spread.FpSpread
        Spread.Sheets.Add(New FarPoint.Win.Spread.SheetView)
        Spread.ActiveSheet.ColumnCount = 2
        Return Spread
    End Function

    Private Sub MDIParent1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Util must hold the server, database and login values before GetConnection builds the
        ' connection from them.
        Util.AppPath = Environment.CurrentDirectory
        Util.ServerIP = My.Settings.ServerIP
        Util.Database = My.Settings.Database
        Util.DbUser = My.Settings.DbUser
        Util.DbPassword = My.Settings.DbPassword
        Util.TerminalNo = 1
        Util.RoleID = 1
        Util.UserName = "user1"
        Util.LoginName = Util.UserName
        Util.UserCon = Util.GetConnection
        ' The connection stays open in Util.UserCon for shared use, and GetOrgInformation reads
        ' through it.
        Util.UserCon.Open()
        Sec = New Secure
        OrgInf = Sec.GetOrgInformation(Util.UserCon)
        Util.SaveOrgDetails(OrgInf)
        Me.WindowState = FormWindowState.Maximized
    End Sub
End Class
