' Imports report print settings from a pair of exported text files, and saves new settings from a
' second spread, all as members of the settings form. SelectImportFile takes a folder, checks that
' its two files exist and carry the same setting number, and fills the SpImport rows. It keeps the
' full file paths and the report id in cell Tags. ImportSelectedFile later reads those Tags,
' removes any same-named non-default setting, and inserts the rows of both files in one
' transaction under a new setting number. The sprImportDos handlers save a setting under a typed
' name and list the grouped columns of a print layout in sprGrp.
Imports Fennoren
Imports Fennoren.DShopaid
Imports DevExpress.XtraEditors
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraReports.UI
Imports DevExpress.Data
Imports DevExpress.XtraReports.Design

Imports System.Drawing.Font
Imports System.Drawing.Printing
Imports System.Math
Imports System.Drawing
Imports System.IO
Imports System.Drawing.Drawing2D

Imports DevExpress.XtraEditors.Repository
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType


Imports DevExpress.XtraTab
Imports DevExpress.XtraLayout


Imports System.Data.SqlClient

Partial Public Class ReportsPrintSettings
    Inherits DevExpress.XtraEditors.XtraForm

    Public Enum PAPER_ORIENTATION
        PORTRAIT
        LANDSCAPE
    End Enum

    Public Enum REPORT_MODE
        DESIGN
        PREVIEW
    End Enum

    ''' <summary>
    ''' Members take the default values 0 to 3 in declaration order.
    ''' </summary>
    Public Enum TABPAGE
        SETTING
        SECTION
        MESSAGE
        IMPORT
    End Enum

#Region "Import Settings"
    ''' <summary>
    ''' Uses the file paths and report id that SelectImportFile stored in the SpImport Tags, so it
    ''' only works after a folder has been chosen. The settings file goes to
    ''' reportssprintsettingscustomized and the design file to reportsPrintDesignCustomized. Both
    ''' are written in one transaction, so either both are saved or neither is.
    ''' </summary>
    Private Sub ImportSelectedFile()
        Dim ObjCmd As IDbCommand
        Dim ObjDa As IDbDataAdapter
        Dim ObjCb As System.Data.Common.DbCommandBuilder
        Dim Dsgn As DataSet
        Dim FileRow As Short
        Dim counter As Short
        Dim Con As IDbConnection
        Dim trn As IDbTransaction
        Dim SettingNo As Integer
        Dim ImportReportID As Integer
        Dim SettingName, TableName As String
        Dim lstSetting As Data4Sql.ReportsSetting
        Try
            Try
                ' The Tag of row 2 holds the report id set by SelectImportFile; Val yields 0 if it
                ' is empty. Row 4 is the name to save under.
                ImportReportID = Val(SpImport.ActiveSheet.Cells(ROW_IMP_MODULE, 1).Tag)
                SettingName = SpImport.ActiveSheet.Cells(ROW_IMP_SAVEAS, 1).Text
                ' An empty name stops the import before any connection is opened.
                If SettingName = "" Then
                    XtraMessageBox.Show("Enter The Setting Name To Save", MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    SpImport.ActiveSheet.SetActiveCell(ROW_IMP_SAVEAS, 1)
                    SpImport.Focus()
                    Exit Sub
                End If
                If CStr(ImportReportID) <> "" Then
                    Try
                        lstSetting = New Data4Sql.ReportsSetting("Reportid=" & ImportReportID, Fennoren.Win.DShopaid.Helper.Util.UserCon, Nothing, False)
                    Catch ETYPE As Exception
                        XtraMessageBox.Show("Unable To Get Report Details For This Setting", MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End Try
                End If


                ' From here on every step shares Con and trn, so the delete of an existing setting
                ' and the inserts commit or roll back together.
                Con = Fennoren.Win.DShopaid.Helper.Util.GetConnection
                With Con
                    .Open()
                    trn = .BeginTransaction
                End With

                Dim dsExists As DataSet
                ' Looks for a setting already saved under this name for the same report. Doubling
                ' single quotes keeps a name such as O'Neil from breaking the literal.
                dsExists = Fennoren.Win.DShopaid.Helper.Util.GetDataSet4Query("Select * From reportssprintsettingscustomized" & _
                                                        " Where Reportid=" & ImportReportID & " and SettingName = '" & Replace(SettingName, "'", "''") & "'", Con, trn)
                If dsExists.Tables.Count > 0 Then
                    If dsExists.Tables(0).Rows.Count > 0 Then
                        ' A matching row with IsDefault = 1 can never be overwritten. A null
                        ' IsDefault counts as not default.
                        If Not IsDBNull(dsExists.Tables(0).Rows(0).Item("IsDefault")) AndAlso Val(dsExists.Tables(0).Rows(0).Item("IsDefault")) = 1 Then
                            XtraMessageBox.Show("Setting Name '" & SettingName & "' Has Already Found As Default Setting" & vbNewLine & _
                                    "So You Can't Overwrite This Setting" & vbNewLine & _
                                    "Please Give Some Other Name To Save Setting", MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            SpImport.ActiveSheet.SetActiveCell(ROW_IMP_SAVEAS, 1)
                            SpImport.Focus()
                            ' Exit Sub still runs the outer Finally, which rolls back the open
                            ' transaction and closes the connection.
                            Exit Sub
                        End If
                        ' The default button is No, so pressing Enter keeps the existing setting.
                        If XtraMessageBox.Show("Setting Name '" & SettingName & "' Already Found" & vbNewLine & _
                            "Do You Want To Overwrite?", MsgHeader, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                            SpImport.ActiveSheet.SetActiveCell(ROW_IMP_SAVEAS, 1)
                            SpImport.Focus()
                            Exit Sub
                        End If

                        'Delete reportssprintsettingscustomized
                        Fennoren.Win.DShopaid.Helper.Util.Delete("reportssprintsettingscustomized", _
                          Con, trn, "Reportid=" & ImportReportID & " and SettingNo=" & dsExists.Tables(0).Rows(0).Item("SettingNo"))

                        Fennoren.Win.DShopaid.Helper.Util.Delete("reportsPrintDesignCustomized", _
                         Con, trn, "Reportid=" & ImportReportID & " and SettingNo=" & dsExists.Tables(0).Rows(0).Item("SettingNo"))
                    End If
                End If


                ' Pass 1 handles the settings file and table, and pass 2 handles the design file
                ' and table. The order matters because SettingNo is worked out in pass 1 and
                ' reused in pass 2, so both tables get the same number.
                For counter = 1 To 2
                    If counter = 1 Then
                        FileRow = ROW_IMP_FILE1
                    Else
                        FileRow = ROW_IMP_FILE2
                    End If
                    If counter = 1 Then
                        TableName = "reportssprintsettingscustomized"
                    Else
                        TableName = "reportsPrintDesignCustomized"
                    End If
                    ObjCmd = Fennoren.Win.DShopaid.Helper.Util.GetCommand
                    ObjDa = Fennoren.Win.DShopaid.Helper.Util.GetDataAdapter
                    With ObjCmd
                        .Connection = Con
                        ' The 1=2 condition returns no rows, so Fill only gives the DataSet the
                        ' table's columns before the file's rows are read into it.
                        .CommandText = "Select * From " & TableName & " Where 1=2"
                        .CommandTimeout = 0
                        .Transaction = trn
                    End With
                    ' Frees the DataSet left over from the previous pass.
                    If Not Dsgn Is Nothing Then Dsgn.Dispose()
                    Dsgn = New DataSet(TableName)
                    ObjDa.SelectCommand = ObjCmd
                    ObjDa.Fill(Dsgn)

                    ' The Tag holds the full path stored by SelectImportFile. Rows loaded by
                    ' ReadXml are in the Added state, so Update below inserts them.
                    Dsgn.ReadXml(SpImport.ActiveSheet.Cells(FileRow, 1).Tag)
                    If counter = 1 Then
                        Dim objrpSettings As Data4Sql.reportssprintsettingsCustomized = _
                        New Data4Sql.reportssprintsettingsCustomized(Con, trn)
                        ' The new number is one above the last one stored for this report and the
                        ' file's Selectmode. For example, if the last is 4, the imported setting
                        ' becomes 5. The name typed by the user replaces the one in the file.
                        SettingNo = Data4Sql.reportssprintsettingsCustomized.GetLastSettingNo(ImportReportID, Dsgn.Tables(0).Rows(0).Item("Selectmode"), Con, trn) + 1
                        Dsgn.Tables(0).Rows(0).Item("SettingName") = SettingName
                    End If
                    ' Only row 0 is renumbered; any further rows keep the values read from the
                    ' file.
                    Dsgn.Tables(0).Rows(0).Item("SettingNo") = SettingNo
                    ' The command builder derives the insert command from the select above, so the
                    ' adapter needs that select to be set first.
                    ObjCb = Fennoren.Win.DShopaid.Helper.Util.GetCommandBuilder(ObjDa)
                    ObjDa.Update(Dsgn)
                Next
                ' Clearing trn and Con after the commit stops the Finally block from rolling back
                ' a committed transaction.
                trn.Commit()
                Con.Close()
                trn = Nothing : Con = Nothing


                XtraMessageBox.Show("Settings Name : " & SettingName & " Imported Successfully!!", MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)


            Catch E3 As Exception
                ' Rolls back the delete and any inserts already sent, then clears both references
                ' so the Finally block does nothing further.
                If Not trn Is Nothing Then
                    trn.Rollback() : trn = Nothing
                End If
                If Not Con Is Nothing Then
                    Con.Close() : Con = Nothing
                End If

                XtraMessageBox.Show(Fennoren.Win.DShopaid.Helper.Util.FormatErrorMessage(E3, ErrorMsgFormat.Notify), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        Finally
            If Not trn Is Nothing Then
                trn.Rollback() : trn = Nothing
            End If
            If Not Con Is Nothing Then
                Con.Close() : Con = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Expects a folder holding two exported files named after the folder itself. For a folder
    ''' C:\Exports\Sales, these are C:\Exports\Sales\1-Sales.Txt and C:\Exports\Sales\2-Sales.Txt.
    ''' It fills the file, module and setting rows of SpImport that ImportSelectedFile later reads.
    ''' </summary>
    Private Sub SelectImportFile()
        Dim FileSelected As FolderBrowserDialog
        Dim SettingFilePath, DesignFilePath, BasePath As String
        Dim Ds1, Ds2 As DataSet
        Dim SettingFileSetNo, DesignFileSetNo, SettingName As Object
        Dim FileReportID As Integer
        Dim objReportSetting As Data4Sql.ReportsSetting
        Try
            ' Clearing first means a cancelled or rejected choice leaves no paths from an earlier
            ' folder in the Tags.
            ClearImportSpread()
            FileSelected = New FolderBrowserDialog
            FileSelected.ShowNewFolderButton = False
            ' The dialog reopens at the last folder that passed the name check in this form, or
            ' else at the process's current directory.
            If LastImportFilePath <> "" Then
                FileSelected.SelectedPath = LastImportFilePath
            Else
                FileSelected.SelectedPath = System.Environment.CurrentDirectory
            End If

            If FileSelected.ShowDialog() <> DialogResult.OK Then Exit Sub
            BasePath = FileSelected.SelectedPath
            If BasePath <> "" Then
                Dim Arr As Array
                Dim strFileName As String
                ' Both slash kinds are treated as separators, and the last segment is the folder
                ' name. A path ending in a separator, such as C:\, gives an empty last segment, so
                ' nothing is filled in.
                Arr = Split(Replace(BasePath, "/", "\"), "\")
                strFileName = Arr(UBound(Arr))
                If strFileName <> "" Then
                    LastImportFilePath = BasePath
                    SettingFilePath = BasePath & "\" & "1-" & strFileName & ".Txt"
                    DesignFilePath = BasePath & "\" & "2-" & strFileName & ".Txt"

                    ' Both files must be present; if either is missing, the spread is cleared
                    ' again.
                    If Not File.Exists(SettingFilePath) = True Or Not File.Exists(DesignFilePath) = True Then
                        XtraMessageBox.Show("Importable Files Doesn't Exist In The Selected Folder", MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ClearImportSpread()
                        Exit Sub
                    End If
                    With SpImport.ActiveSheet
                        ' Text shows only the file name, while Tag keeps the full path that
                        ' ImportSelectedFile reads with ReadXml.
                        .Cells(ROW_IMP_FILE1, 1).Text = "1-" & strFileName & ".Txt"
                        .Cells(ROW_IMP_FILE2, 1).Text = "2-" & strFileName & ".Txt"
                        .Cells(ROW_IMP_FILE1, 1).Tag = SettingFilePath
                        .Cells(ROW_IMP_FILE2, 1).Tag = DesignFilePath

                        If Not Ds1 Is Nothing Then Ds1.Dispose()
                        Ds1 = New DataSet("ReportssPrintSettings")
                        Ds1.ReadXml(.Cells(ROW_IMP_FILE1, 1).Tag)

                        ' Only the first row of each file is inspected for the report id, setting
                        ' name and setting number.
                        FileReportID = Ds1.Tables(0).Rows(0).Item("reportid").ToString
                        SettingName = Ds1.Tables(0).Rows(0).Item("Settingname").ToString
                        SettingFileSetNo = Ds1.Tables(0).Rows(0).Item("SettingNo").ToString
                        If Not Ds2 Is Nothing Then Ds1.Dispose()
                        Ds2 = New DataSet("ReportsPrintDesign")
                        Ds2.ReadXml(.Cells(ROW_IMP_FILE2, 1).Tag)
                        DesignFileSetNo = Ds2.Tables(0).Rows(0).Item("SettingNo").ToString

                        ' The two files must come from one export. The setting numbers are
                        ' compared as strings, so "3" and "3" match, while "3" and "4" reject the
                        ' folder.
                        If SettingFileSetNo <> DesignFileSetNo Then
                            XtraMessageBox.Show("Cann't Import File" & vbNewLine & _
                            "The Files Of This Folder Are From Different Settings")
                            ClearImportSpread()
                            Exit Sub
                        End If

                        ' The module row is filled from the form's current Reportid. Its Tag
                        ' supplies the id that ImportSelectedFile imports under, and locking the
                        ' cell keeps the user from editing it.
                        If CStr(Reportid) <> "" Then
                            objReportSetting = New Data4Sql.ReportsSetting("Reportid=" & Reportid, Fennoren.Win.DShopaid.Helper.Util.UserCon, Nothing, False)
                            .Cells(ROW_IMP_MODULE, 1).Text = objReportSetting.ReportTitle
                            .Cells(ROW_IMP_MODULE, 1).Tag = objReportSetting.ReportId
                            .Cells(ROW_IMP_MODULE, 1).Locked = True
                        End If
                        ' Shows the name stored in the file. The name actually used on import is
                        ' the one entered in the save-as row.
                        .Cells(ROW_IMP_SETTING, 1).Text = SettingName

                    End With
                End If
            End If
        Catch E1 As Exception
            XtraMessageBox.Show(Fennoren.Win.DShopaid.Helper.Util.FormatErrorMessage(E1, ErrorMsgFormat.Notify), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    Private Sub SpImport_CellClick(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.CellClickEventArgs) Handles SpImport.CellClick

    End Sub


    ''' <summary>
    ''' Shows the focus indicator on the spread while it has focus; the Leave handler below removes
    ''' it.
    ''' </summary>
    Private Sub SpImport_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles SpImport.Enter
        Fennoren.Win.DShopaid.Helper.Util.SetFocusIndicator(SpImport)
    End Sub

    Private Sub SpImport_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles SpImport.Leave
        Fennoren.Win.DShopaid.Helper.Util.ReSetFocusIndicator(SpImport)
    End Sub

#End Region


#Region "Load Setting"
    ''' <summary>
    ''' Settings are loaded only when the tab at index 4 is selected, but the focus setup below runs
    ''' on every tab change. It makes the two label cells in column 0 unfocusable and puts the
    ''' cursor in the value column of row 0.
    ''' </summary>
    Private Sub TabControl1_SelectedPageChanged(ByVal sender As Object, ByVal e As DevExpress.XtraTab.TabPageChangedEventArgs) Handles TabControl1.SelectedPageChanged
        Try
            If TabControl1.SelectedTabPageIndex = 4 Then
                LoadSettingsFromDos()
            End If
            With sprImportDos.ActiveSheet
                .Cells(0, 0).CanFocus = False
                .Cells(1, 0).CanFocus = False
                .SetActiveCell(0, 1)
            End With
            sprImportDos.Focus()
        Catch E1 As Exception
            XtraMessageBox.Show(Fennoren.Win.DShopaid.Helper.Util.FormatErrorMessage(E1, ErrorMsgFormat.Notify), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Saves a new setting named in row 1. The setting cell is set to 0 with the text "Add New"
    ''' before InitializeAll(False) runs. The typed name is written only after that, so SaveSetting
    ''' runs with a value and Tag of 0 and the name from row 1.
    ''' </summary>
    Private Sub sprImportDos_ButtonClicked(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.EditorNotifyEventArgs) Handles sprImportDos.ButtonClicked
        Try
            If sprImportDos.ActiveSheet.Cells(1, 1).Text <> "" Then
                SpModule.ActiveSheet.Cells(ROW_SETTING, COL_SETTING).Value = 0
                SpModule.ActiveSheet.Cells(ROW_SETTING, COL_SETTING).Tag = 0
                SpModule.ActiveSheet.Cells(ROW_SETTING, COL_SETTING).Text = "Add New"
                InitializeAll(False)
                SpModule.ActiveSheet.Cells(ROW_SETTING, COL_SETTING).Text = sprImportDos.ActiveSheet.Cells(1, 1).Text
                Call SaveSetting(False, True)
            Else
                XtraMessageBox.Show("Enter Valid SettingName to Save", MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            XtraMessageBox.Show(Fennoren.Win.DShopaid.Helper.Util.FormatErrorMessage(ex, ErrorMsgFormat.Notify), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub


    ''' <summary>
    ''' Closing the combo in row 0 clears the name in row 1 and moves the cursor there, ready for a
    ''' new name.
    ''' </summary>
    Private Sub sprImportDos_ComboCloseUp(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.EditorNotifyEventArgs) Handles sprImportDos.ComboCloseUp
        Try
            If sprImportDos.ActiveSheet.ActiveRowIndex = 0 Then
                sprImportDos.ActiveSheet.Cells(1, 1).Text = ""
                sprImportDos.ActiveSheet.SetActiveCell(1, 1)
                sprImportDos.Focus()
            End If
        Catch ex As Exception
            XtraMessageBox.Show(Fennoren.Win.DShopaid.Helper.Util.FormatErrorMessage(ex, ErrorMsgFormat.Notify), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' When subtotals exist, rebuilds the sprGrp list from the print layout chosen in row 0. The
    ''' layout is looked up in both the standard and the customized print info tables. The UNION
    ''' drops identical rows, so a layout present in both tables still counts once.
    ''' </summary>
    Private Sub sprImportDos_ComboSelChange(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.EditorNotifyEventArgs) Handles sprImportDos.ComboSelChange
        Try
            If subtotalexists = True Then
                Dim strcol() As String, sqlstr As String, strGroupcol() As String
                Dim i As Integer, ds As DataSet

                sprGrp.ActiveSheet.RowCount = 0
                sqlstr = "select Reportid,PrintName,reportheadername,GroupedColumn,Printid from reportprintinfo where reportid=" & Reportid & " and Printid=" & rptaction.PrintId & " and PrintName='" & Replace(sprImportDos.ActiveSheet.Cells(0, 1).Text, "'", "''") & "'"
                sqlstr = sqlstr & " union select Reportid,PrintName,reportheadername,GroupedColumn,Printid from reportprintinfocustomized where reportid=" & Reportid & " and Printid=" & rptaction.PrintId & " and PrintName='" & Replace(sprImportDos.ActiveSheet.Cells(0, 1).Text, "'", "''") & "'"

                ds = Fennoren.Win.DShopaid.Helper.Util.GetDataSet4Query(sqlstr, Nothing)
                ' Any result other than exactly one row leaves the list empty.
                If ds.Tables(0).Rows.Count = 1 Then
                    ' reportheadername and GroupedColumn are parallel pipe-separated lists, and
                    ' each header whose flag is "1" becomes an unchecked row. For example, headers
                    ' Item|Qty|Amount with flags 1|0|1 give the rows Item and Amount.
                    strcol = Split(ds.Tables(0).Rows(0).Item("reportheadername"), "|")
                    ' A null GroupedColumn leaves strGroupcol as Nothing, so no rows are added.
                    If Not IsDBNull(ds.Tables(0).Rows(0).Item("GroupedColumn")) Then
                        strGroupcol = Split(ds.Tables(0).Rows(0).Item("GroupedColumn"), "|")
                    End If
                    For i = 0 To UBound(strcol)
                        If Not strGroupcol Is Nothing Then
                            ' Headers beyond the end of the flag list are skipped.
                            If i <= UBound(strGroupcol) Then
                                Try
                                    If strGroupcol(i) = "1" Then
                                        sprGrp.ActiveSheet.RowCount += 1
                                        sprGrp.ActiveSheet.Cells(sprGrp.ActiveSheet.RowCount - 1, 0).Value = False
                                        sprGrp.ActiveSheet.Cells(sprGrp.ActiveSheet.RowCount - 1, 1).Value = strcol(i)
                                    End If
                                Catch EX As Exception
                                End Try

                            End If
                        End If
                    Next
                    ' Column 0 becomes a check box for choosing groups, while the locked,
                    ' unfocusable column 1 only shows the header names.
                    chkcell = New CheckBoxCellType
                    sprGrp.ActiveSheet.Columns(0).CellType = chkcell
                    sprGrp.ActiveSheet.Columns(1).Locked = True
                    sprGrp.ActiveSheet.Columns(1).CanFocus = False
                Else
                    sprGrp.ActiveSheet.RowCount = 0
                End If


                ' The list and its label are shown whenever subtotals exist, even if no grouped
                ' column was found.
                sprGrp.Visible = True
                lblgrpheader.Visible = True
            Else
                sprGrp.Visible = False
                lblgrpheader.Visible = False
            End If



        Catch Ex2 As Exception
            XtraMessageBox.Show(Fennoren.Win.DShopaid.Helper.Util.FormatErrorMessage(Ex2, ErrorMsgFormat.Notify), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub sprImportDos_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles sprImportDos.Enter
        Fennoren.Win.DShopaid.Helper.Util.SetFocusIndicator(sprImportDos)
    End Sub

    Private Sub sprImportDos_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles sprImportDos.KeyPress
        Try
            ' Character code 13 is Enter. Pressing it in row 2 does the same save as the button,
            ' using the name in row 1.
            If Asc(e.KeyChar) = 13 Then
                If sprImportDos.ActiveSheet.ActiveRowIndex = 2 Then
                    If sprImportDos.ActiveSheet.Cells(1, 1).Text <> "" Then
                        SpModule.ActiveSheet.Cells(ROW_SETTING, COL_SETTING).Value = 0
                        SpModule.ActiveSheet.Cells(ROW_SETTING, COL_SETTING).Tag = 0
                        SpModule.ActiveSheet.Cells(ROW_SETTING, COL_SETTING).Text = "Add New"
                        InitializeAll(False)
                        SpModule.ActiveSheet.Cells(ROW_SETTING, COL_SETTING).Text = sprImportDos.ActiveSheet.Cells(1, 1).Text
                        Call SaveSetting(False, True)
                    Else
                        XtraMessageBox.Show("Enter Valid SettingName to Save", MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If


                End If
            End If
        Catch ex As Exception
            XtraMessageBox.Show(Fennoren.Win.DShopaid.Helper.Util.FormatErrorMessage(ex, ErrorMsgFormat.Notify), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub sprImportDos_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles sprImportDos.Leave
        Fennoren.Win.DShopaid.Helper.Util.ReSetFocusIndicator(sprImportDos)
    End Sub

    ''' <summary>
    ''' The same focus indicator pair as the other spreads, applied to the group list.
    ''' </summary>
    Private Sub sprGrp_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles sprGrp.Enter
        Fennoren.Win.DShopaid.Helper.Util.SetFocusIndicator(sprGrp)
    End Sub

    Private Sub sprGrp_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles sprGrp.Leave
        Fennoren.Win.DShopaid.Helper.Util.ReSetFocusIndicator(sprGrp)
    End Sub

#End Region

End Class
