' Handles the report designer's save, save-as and closing commands. Each command is first checked
' with RepPrintUtility, and any message it returns is shown instead. A save stores the designer's
' layout in the database row for the report's setting. Save-as and closing only mark the panel as
' saved.
Imports Fennoren.Win.DShopaid.Helper
Imports Fennoren.DShopaid.Data4Sql
Imports System.Text
Imports System.IO
Imports Fennoren.DShopaid

Imports DevExpress.XtraReports.UserDesigner
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraEditors

Public Class SaveCommandHandler
    Implements ICommandHandler
    Private DEvXMessageBox As XtraMessageBox
    ''' <summary>
    ''' PackageId 1 or 6 uses the "-DE" caption; any other value uses "-RE".
    ''' </summary>
    Private MsgHeader As String = IIf(Util.PackageId = 1 Or Util.PackageId = 6, "Shopaid.Net-DE", "Shopaid.Net-RE")
    Private panel As XRDesignPanel
    Public Sub New(ByVal panel As XRDesignPanel)
        Me.panel = panel
    End Sub
    ''' <summary>
    ''' Sets handled to True for every command it accepts, even when validation fails, so the
    ''' designer does not run its own handling.
    ''' </summary>
    Public Overridable Sub HandleCommand(ByVal command As ReportCommand, ByVal args() As Object, ByRef handled As Boolean) Implements ICommandHandler.HandleCommand
        Try
            If CanHandleCommand(command) Then
                Dim objPrintingUtility As New RepPrintUtility
                Dim Ret As String
                Ret = objPrintingUtility.ValidateOrgAndSoftwareByInfo(panel.Report)
                If Ret <> "" Then
                    MsgBox(Ret, MsgBoxStyle.Information)
                ElseIf command = ReportCommand.SaveFile Then
                    Save()
                Else : panel.ReportState = ReportState.Saved : End If
                handled = True
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Public Overridable Function CanHandleCommand(ByVal command As ReportCommand) As Boolean Implements ICommandHandler.CanHandleCommand
        Return command = ReportCommand.SaveFile OrElse command = ReportCommand.SaveFileAs OrElse command = ReportCommand.Closing
    End Function
    Private Sub Save()
        Dim dbCon As IDbConnection
        Try
            Dim repd As ReportsPrintDesigner = panel.Report
            ' Setting number 0 and a setting named "default" in any letter case are never written
            ' over.
            If repd.Params.SettingNo = 0 Then
                DEvXMessageBox.Show("Unable to save setting" & vbCrLf & "Please try to save through main screen", MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            ElseIf UCase(repd.Params.SettingName) = "DEFAULT" Then
                DEvXMessageBox.Show("Unable to Modify Default Design", MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub

            Else
                dbCon = Util.GetConnection
                dbCon.Open()
                ' Quotes in the select mode are doubled, so "a'b" becomes 'a''b' in the filter.
                Dim repsd As New reportsprintdesignCustomized("Reportid=" & repd.Params.reportid & " and SettingNo = " & repd.Params.SettingNo & " and Selectmode = '" & Replace(repd.Params.selectmode, "'", "''") & "'", dbCon, Nothing, False)
                ' The layout is written to Design.Repx in the current directory and read back line
                ' by line. Each line is given a CRLF ending before the text is stored in the
                ' Design column. On a case-insensitive file system such as Windows, "Design.Repx"
                ' and "Design.repx" name the same file.
                repd.SaveLayout("Design.Repx")
                Dim sb As New StringBuilder
                Using sr As New StreamReader("Design.repx")
                    While Not sr.EndOfStream
                        sb.Append(sr.ReadLine + vbCrLf)
                    End While
                End Using
                repsd.Design = sb.ToString
                repsd.Update()
                dbCon.Close()
                dbCon = Nothing
                DEvXMessageBox.Show("Setting have been saved successflly", MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
                panel.ReportState = ReportState.Saved
            End If


        Catch ex As Exception
            If dbCon IsNot Nothing Then
                If dbCon.State = ConnectionState.Open Then
                    dbCon.Close()
                    dbCon = Nothing
                End If
            End If
            DEvXMessageBox.Show(Util.FormatErrorMessage(ex, ErrorMsgFormat.Detailed), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub
End Class
