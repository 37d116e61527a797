' Commands for the print-settings form, all working on the report chosen in SpModule's module cell
' and the setting chosen in its setting cell. The module cell's Tag holds the report id, and the
' setting cell's Value (or Tag) holds the setting number. The selectmode field narrows every query
' and delete. LoadSettingName fills the setting combo that the other commands read. ShowReport
' copies the grid's settings and the stored procedure's parameters into Rep, then opens it in the
' designer or the preview. ExportSetting writes a setting's rows to XML files, and DeleteSetting
' removes them inside one transaction.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraReports.UserDesigner
Imports System.IO
Imports System.Data.SqlClient
Imports Fennoren.Win.DShopaid.Helper.Util
Imports DevExpress.XtraReports.Parameters

Partial Public Class ReportsPrintSettings
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Validates the module, pushes the grid's settings into Rep, rebuilds Rep.Params and the
    ''' report parameters, then opens either the designer or the preview. Any exception is shown in
    ''' a message box. The designer form is created up front, so the Finally disposes it on every
    ''' path, including early exits and preview.
    ''' </summary>
    Private Sub ShowReport(ByVal RepMode As REPORT_MODE)
        Dim xrdesignformex As New DevExpress.XtraReports.UserDesigner.XRDesignFormEx
        Try
            ' A Tag of zero or less means no report is chosen, so nothing is saved into Rep.
            If SpModule.ActiveSheet.Cells(ROW_MODULE, COL_MODULE).Tag <= 0 Then
                XtraMessageBox.Show("Select the Report to perform", MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
                SpModule.ActiveSheet.SetActiveCell(ROW_MODULE, COL_MODULE)
                SpModule.Focus()
                Exit Sub
            End If
            ' Runs before Params is replaced, so Rep already holds the current grid values when
            ' the designer or preview opens.
            SaveSettingsToReport(False, False)
            SectionParams = New MyParameterCollection
            Rep.Params = New PrintParams
            ' The combo's Value is the setting number, since LoadSettingName sets EditorValue to
            ' ItemData. "Add New" gives 0, so the code falls back to the Tag, which
            ' LoadSettingName sets to the default setting's number. If both are 0, SettingNo stays
            ' 0.
            Rep.Params.SettingNo = Val(SpModule.ActiveSheet.Cells(ROW_SETTING, COL_SETTING).Value)
            If Rep.Params.SettingNo = 0 Then
                If Not Val(SpModule.ActiveSheet.Cells(ROW_SETTING, COL_SETTING).Tag) = 0 Then
                    Rep.Params.SettingNo = Val(SpModule.ActiveSheet.Cells(ROW_SETTING, COL_SETTING).Tag)
                End If
            End If


            Rep.Params.SettingName = SpModule.ActiveSheet.Cells(ROW_SETTING, COL_SETTING).Text
            Rep.Params.reportid = Val(SpModule.ActiveSheet.Cells(ROW_MODULE, COL_MODULE).Tag)
            Rep.Params.StoredProcedureName = sProcedureName
            Rep.Params.selectmode = selectmode
            Rep.Params.ResultNames = sResultNames
            Rep.Params.HeaderMessages = Me.GetHeaderMessageInfo
            Rep.Params.FooterMessages = Me.GetFooterMessageInfo
            Rep.Params.InputDefaultParameters = DefaultParams
            ' The report refetches its data through this window's utility, which holds the parameter sheets.
            Rep.WinUtility = RepUtility
            '****************************************************
            Rep.Parameters.Clear()
            ' SP_Help returns the procedure's parameter list as its second result set, so with
            ' fewer than two tables there is nothing to type the parameters by.
            Dim ds As DataSet = GetDataSet4Query("SP_Help " & sProcedureName, UserCon, Nothing)
            If ds.Tables.Count <= 1 Then
                XtraMessageBox.Show("Unable To Get Input Parameters For This Module", MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' Each input parameter becomes a report parameter named without "@", while the lookup
            ' adds "@" to match SP_Help's names. For example, ParameterName "FromDate" finds the
            ' row "@FromDate"; if its Type is "datetime", the parameter becomes DateTime. With no
            ' matching row, the GoTo skips typing but still adds the parameter.
            For Each par As MyParameter In InputParams
                Dim param As New DevExpress.XtraReports.Parameters.Parameter
                param.Name = par.ParameterName
                Dim pardt() As DataRow = ds.Tables(1).Select("Parameter_Name = '@" & par.ParameterName & "'")
                If pardt.Length <= 0 Then GoTo AddParam
                ' UCase makes the type match case-insensitive. INT and TINYINT both map to Int32,
                ' and any other SQL type keeps the type a new Parameter starts with.
                If UCase(pardt(0)("Type")) = "VARCHAR" Then
                    param.ParameterType = DevExpress.XtraReports.Parameters.ParameterType.String
                ElseIf UCase(pardt(0)("Type")) = "DATETIME" Then
                    param.ParameterType = DevExpress.XtraReports.Parameters.ParameterType.DateTime
                ElseIf UCase(pardt(0)("Type")) = "INT" Then
                    param.ParameterType = DevExpress.XtraReports.Parameters.ParameterType.Int32
                ElseIf UCase(pardt(0)("Type")) = "TINYINT" Then
                    param.ParameterType = DevExpress.XtraReports.Parameters.ParameterType.Int32
                ElseIf UCase(pardt(0)("Type")) = "BIT" Then
                    param.ParameterType = DevExpress.XtraReports.Parameters.ParameterType.Boolean
                End If
AddParam:
                Rep.Parameters.Add(param)
            Next
            ' Makes the viewer ask for the parameter values before the document is built.
            Rep.RequestParameters = True
            ' Joins the module text and the setting text with a dash, for example "Sales-Default".
            Rep.Name = SpModule.ActiveSheet.Cells(ROW_MODULE, COL_MODULE).Text & "-" & SpModule.ActiveSheet.Cells(ROW_SETTING, COL_SETTING).Text
            If RepMode = REPORT_MODE.DESIGN Then
                Try
                    ' Any failure here is ignored, including Dsprint already being Nothing.
                    Rep.Dsprint.Dispose()
                    Rep.Dsprint = Nothing
                Catch ex As Exception
                End Try
                xrdesignformex.DesignPanel.OpenReport(Rep)
                ' With the wizard, query editing, new, open and save-as commands hidden, the
                ' report can only be saved through the handler registered below.
                xrdesignformex.DesignPanel.SetCommandVisibility(DevExpress.XtraReports.UserDesigner.ReportCommand.NewReportWizard, DevExpress.XtraReports.UserDesigner.CommandVisibility.None)
                xrdesignformex.DesignPanel.SetCommandVisibility(DevExpress.XtraReports.UserDesigner.ReportCommand.EditQuery, DevExpress.XtraReports.UserDesigner.CommandVisibility.None)
                xrdesignformex.DesignPanel.SetCommandVisibility(DevExpress.XtraReports.UserDesigner.ReportCommand.NewReport, DevExpress.XtraReports.UserDesigner.CommandVisibility.None)
                xrdesignformex.DesignPanel.SetCommandVisibility(DevExpress.XtraReports.UserDesigner.ReportCommand.OpenFile, DevExpress.XtraReports.UserDesigner.CommandVisibility.None)
                xrdesignformex.DesignPanel.SetCommandVisibility(DevExpress.XtraReports.UserDesigner.ReportCommand.SaveFileAs, DevExpress.XtraReports.UserDesigner.CommandVisibility.None)
                Dim panel As DevExpress.XtraReports.UserDesigner.XRDesignPanel = xrdesignformex.DesignPanel
                panel.AddCommandHandler(New SaveCommandHandler(panel))
                GC.Collect()
                ' ShowDialog blocks until the designer closes; only then is the report closed and
                ' the grid refreshed from it, so edits made in the designer reach the form.
                xrdesignformex.ShowDialog()
                panel.CloseReport()
                DisplaySettingsFromReport()
            ElseIf RepMode = REPORT_MODE.PREVIEW Then
                Rep.ScriptLanguage = DevExpress.XtraReports.ScriptLanguage.VisualBasic

                ' Report scripts are compiled as Visual Basic, with the application's startup
                ' folder given as the script reference.
                Rep.ScriptReferences = New String() {Application.StartupPath}
                Rep.PrintingSystem.ShowMarginsWarning = False
                ' The preview's parameter submit rebuilds from this snapshot, as the designer's does from the one taken at its load.
                Rep.SharedParams = Rep.Params.Clone()
                ' CreateDocument builds the pages before the preview dialog opens.
                Rep.CreateDocument()
                Rep.ShowPreviewDialog()
            End If
            GC.Collect()
        Catch ex As Exception
            XtraMessageBox.Show(FormatErrorMessage(ex, ErrorMsgFormat.Detailed), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            xrdesignformex.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Exports only a chosen module and a saved setting; "Add New" has number 0 and is rejected.
    ''' Rows are read only from the two Customized tables, and both must return rows before anything
    ''' is written.
    ''' </summary>
    Private Sub ExportSetting()
        Try
            If Val(SpModule.ActiveSheet.Cells(ROW_MODULE, COL_MODULE).Tag) <= 0 Then
                XtraMessageBox.Show(Me, "Select Valid Module", "Report Print Settings", MessageBoxButtons.OK, MessageBoxIcon.Information)
                SpModule.ActiveSheet.SetActiveCell(ROW_MODULE, COL_MODULE)
                SpModule.Focus()
                Exit Sub
            End If
            If Val(SpModule.ActiveSheet.Cells(ROW_SETTING, COL_SETTING).Value) <= 0 Then
                XtraMessageBox.Show(Me, "Select valid Setting", "Report Print Settings", MessageBoxButtons.OK, MessageBoxIcon.Information)
                SpModule.ActiveSheet.SetActiveCell(ROW_SETTING, COL_SETTING)
                SpModule.Focus()
                Exit Sub
            End If
            Dim tmpReportid As Integer
            Dim tmpsettingNo As Integer
            tmpReportid = Val(SpModule.ActiveSheet.Cells(ROW_MODULE, COL_MODULE).Tag)
            tmpsettingNo = Val(SpModule.ActiveSheet.Cells(ROW_SETTING, COL_SETTING).Value)
            Dim tmpSettingName As String
            tmpSettingName = SpModule.ActiveSheet.Cells(ROW_SETTING, COL_SETTING).Text
            Dim DS As DataSet
            ' Doubling single quotes keeps the selectmode value inside its SQL string literal.
            DS = GetDataSet4Query("Select * from reportssprintsettingscustomized Where Reportid = " & tmpReportid & " and selectmode='" & Replace(selectmode, "'", "''") & "' And SettingNo = " & tmpsettingNo, UserCon, Nothing)
            Dim DsDesign As DataSet
            DsDesign = GetDataSet4Query("Select * from reportsPrintDesignCustomized Where Reportid = " & tmpReportid & " and selectmode='" & Replace(selectmode, "'", "''") & "' And SettingNo = " & tmpsettingNo, UserCon, Nothing)
            If (DS.Tables.Count <= 0) OrElse (DS.Tables(0).Rows.Count <= 0) Then
                XtraMessageBox.Show("Unable To Read Details For This Setting", "Windows Print Settings", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If (DsDesign.Tables.Count <= 0) OrElse (DsDesign.Tables(0).Rows.Count <= 0) Then
                XtraMessageBox.Show("Unable To Read Design For This Setting", "Windows Print Settings", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim SettingFolder As String
            ' The folder is a relative path, so it is created under the current working directory.
            ' It is named as the setting name followed by six digits of the date in ddMMyy form;
            ' for a setting "Invoice", this gives "Invoice" plus those six digits.
            SettingFolder = tmpSettingName & Format(Fennoren.Win.DShopaid.Helper.Util.GetDate(Nothing, Nothing, ""), "ddMMyy")
            Dim SettingPath As String
            Dim DesignPath As String
            If Not Directory.Exists(SettingFolder) Then
                Directory.CreateDirectory(SettingFolder)
            End If
            ' The "1-" file holds the settings rows and the "2-" file the design rows. WriteXml
            ' writes XML despite the .Txt extension and replaces any file of the same name.
            SettingPath = SettingFolder & "\1-" & tmpSettingName & Format(Fennoren.Win.DShopaid.Helper.Util.GetDate(Nothing, Nothing, ""), "ddMMyy") & ".Txt"
            DS.WriteXml(SettingPath)
            DesignPath = SettingFolder & "\2-" & tmpSettingName & Format(Fennoren.Win.DShopaid.Helper.Util.GetDate(Nothing, Nothing, ""), "ddMMyy") & ".Txt"
            DsDesign.WriteXml(DesignPath)
            XtraMessageBox.Show(Me, "Setting : '" & tmpSettingName & "' Exported Successfully ", MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            XtraMessageBox.Show(FormatErrorMessage(ex, ErrorMsgFormat.Detailed), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Deletes the selected setting's settings and design rows inside one transaction, then
    ''' reinitialises the form. A setting named DEFAULT, in any case, is removed from the base
    ''' tables, and every other setting from the Customized tables. The settings row is matched by
    ''' name as well as by number, but the design rows only by report, selectmode and number.
    ''' </summary>
    Private Sub DeleteSetting()
        Dim conn As IDbConnection

        Dim ModuleId As Integer
        Dim settingNo As Integer
        Dim SettingName As String
        Dim t As IDbTransaction
        Try
            ModuleId = Val(SpModule.ActiveSheet.Cells(ROW_MODULE, COL_MODULE).Tag)
            settingNo = Val(SpModule.ActiveSheet.Cells(ROW_SETTING, COL_SETTING).Value)
            SettingName = Trim(SpModule.ActiveSheet.Cells(ROW_SETTING, COL_SETTING).Text)
            If settingNo <= 0 Then
                XtraMessageBox.Show("No Setting Has Been Selected To Delete", MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' Button2 is the default, so pressing Enter answers No and nothing is deleted.
            If XtraMessageBox.Show("Do you wish to delete the selected setting?", MsgHeader, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then Exit Sub
            conn = GetConnection()
            conn.Open()
            t = conn.BeginTransaction
            If UCase(SettingName) = "DEFAULT" Then
                Delete("reportssprintsettings", conn, t, "Reportid = " & ModuleId & " and selectmode='" & Replace(selectmode, "'", "''") & "' and SettingNo=" & settingNo & " and SettingName='" & Replace(SettingName, "'", "''") & "'")
                Delete("reportsprintdesign", conn, t, "Reportid = " & ModuleId & " and selectmode='" & Replace(selectmode, "'", "''") & "' and SettingNo=" & settingNo)
            Else
                Delete("reportssprintsettingsCustomized", conn, t, "Reportid = " & ModuleId & " and selectmode='" & Replace(selectmode, "'", "''") & "' and SettingNo=" & settingNo & " and SettingName='" & Replace(SettingName, "'", "''") & "'")
                Delete("reportsprintdesignCustomized", conn, t, "Reportid = " & ModuleId & " and selectmode='" & Replace(selectmode, "'", "''") & "' and SettingNo=" & settingNo)
            End If
            t.Commit()
            conn.Close()
            ' Both are cleared after the commit, so a later error in the message box or in
            ' InitializeAll does not call Rollback on a committed transaction.
            t = Nothing
            conn = Nothing
            XtraMessageBox.Show("Setting : " & SpModule.ActiveSheet.Cells(ROW_SETTING, COL_SETTING).Text & " have been deleted successfully", MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.InitializeAll(False)
        Catch ex As Exception
            ' The guards cover errors thrown before the connection or the transaction exists.
            If Not t Is Nothing Then t.Rollback() : t = Nothing
            If Not conn Is Nothing Then conn.Close() : conn = Nothing
            XtraMessageBox.Show(FormatErrorMessage(ex, ErrorMsgFormat.Detailed), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    Private Sub ExitModule()
        Try
        Catch ex As Exception
            XtraMessageBox.Show(FormatErrorMessage(ex, ErrorMsgFormat.Detailed), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Wraps LoadDetailSection so that its failures appear as a message instead of propagating to
    ''' the caller.
    ''' </summary>
    Private Sub SetSectionDetails()
        Try
            LoadDetailSection()
        Catch ex As Exception
            XtraMessageBox.Show(FormatErrorMessage(ex, ErrorMsgFormat.Detailed), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Returns 1 for True and 0 for False.
    ''' </summary>
    Private Function GetIntForBool(ByVal BoolValue As Boolean) As Integer
        Try
            If BoolValue Then
                GetIntForBool = 1
            Else
                GetIntForBool = 0
            End If
        Catch ex As Exception
            XtraMessageBox.Show(FormatErrorMessage(ex, ErrorMsgFormat.Detailed), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Function
    ''' <summary>
    ''' Builds the setting combo from dsp_ReportwindowsPrintFormat for the current report id and
    ''' selectmode. When IsloadFromReport is True, it also selects the default setting, or "Add New"
    ''' if none is flagged. The connection is closed in the Finally whatever happens.
    ''' </summary>
    Private Sub LoadSettingName(Optional ByVal IsloadFromReport As Boolean = False)
        ' Stays -1 unless some row is flagged as the default; it is compared with -1 below.
        Dim DefaultRow As Object = -1
        Dim conn As IDbConnection = Nothing
        Try
            conn = GetConnection()
            conn.Open()
            Dim ipParams As New MyParameterCollection
            Dim rID As Integer
            Dim ds As DataSet
            rID = Val(SpModule.ActiveSheet.Cells(ROW_MODULE, COL_MODULE).Tag)
            ipParams.Add(New MyParameter("@ReportId", rID))
            ipParams.Add(New MyParameter("@Procmode", selectmode))
            ds = GetDataSet4SP("dsp_ReportwindowsPrintFormat", ipParams, conn, Nothing)
            Dim SettingValues(0) As String
            Dim SettingData(0) As String
            If ds.Tables.Count > 0 Then
                If ds.Tables(0).Rows.Count > 0 Then
                    ' ReDim takes the upper bound, so with 3 rows the arrays get indices 0 to 3.
                    ' Rows fill 0 to 2 and index 3 is left for "Add New".
                    ReDim SettingValues(ds.Tables(0).Rows.Count)
                    ReDim SettingData(ds.Tables(0).Rows.Count)
                    For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                        SettingValues(i) = ds.Tables(0).Rows(i)("printname")
                        SettingData(i) = ds.Tables(0).Rows(i)("SettingNo")
                        ' If several rows are flagged "1", the last one wins.
                        If ds.Tables(0).Rows(i)("setasdefault") = "1" Then DefaultRow = i
                    Next
                End If
            End If
            ' With no rows, the arrays keep their single element, so the combo shows only "Add
            ' New" with data 0.
            SettingValues(UBound(SettingValues)) = "Add New"
            SettingData(UBound(SettingData)) = 0
            Dim Combo As New FarPoint.Win.Spread.CellType.ComboBoxCellType
            ' ItemData makes the cell's Value the setting number rather than the text. Editable
            ' lets a new name be typed, which ShowReport reads through Text.
            Combo.EditorValue = FarPoint.Win.Spread.CellType.EditorValue.ItemData
            Combo.Editable = True
            Combo.Items = SettingValues
            Combo.ItemData = SettingData
            SpModule.ActiveSheet.Cells(ROW_SETTING, COL_SETTING).CellType = Combo
            If IsloadFromReport Then
                If DefaultRow <> -1 Then
                    ' Setting both Value and Tag lets ShowReport's Tag fallback find the default
                    ' setting number.
                    SpModule.ActiveSheet.Cells(ROW_SETTING, COL_SETTING).Value = ds.Tables(0).Rows(DefaultRow)("SettingNo")
                    SpModule.ActiveSheet.Cells(ROW_SETTING, COL_SETTING).Tag = ds.Tables(0).Rows(DefaultRow)("SettingNo")
                Else
                    SpModule.ActiveSheet.Cells(ROW_SETTING, COL_SETTING).Value = 0
                    SpModule.ActiveSheet.Cells(ROW_SETTING, COL_SETTING).Tag = 0
                    SpModule.ActiveSheet.Cells(ROW_SETTING, COL_SETTING).Text = "Add New"
                End If
            End If
        Catch ex As Exception
            XtraMessageBox.Show(FormatErrorMessage(ex, ErrorMsgFormat.Detailed), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            ' conn starts as Nothing, so Close is skipped if GetConnection itself failed.
            If Not conn Is Nothing Then conn.Close()
        End Try
    End Sub
End Class
