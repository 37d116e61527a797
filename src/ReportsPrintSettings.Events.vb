' Event handlers for a form that edits per-report print settings, laid out in FarPoint Spread
' grids. Load builds a RepPrintUtility from three input spreads and sets keyboard movement and
' focus indicators on each grid. It locks the caption columns and fills the paper-size and
' orientation combos from the default printer. It then shows the report title and either prepares
' a new setting or loads the chosen stored one. The other handlers send toolbar buttons to save,
' preview, export, import, delete or close. They also move the cursor between grids by posting Tab
' keystrokes and toggle focus indicators on Enter and Leave.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraPrinting
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports Fennoren.Win.DShopaid.Helper
Imports Fennoren.Win.DShopaid.Helper.Util
Imports Fennoren.DShopaid.Data4Sql
Partial Public Class ReportsPrintSettings
    Inherits DevExpress.XtraEditors.XtraForm

#Region "Reportings functions"

#End Region

    ''' <summary>
    ''' The whole load runs in one Try. A failure at any step shows a detailed message and skips
    ''' every later step, leaving the form partly set up.
    ''' </summary>
    Private Sub reportssprintsettings_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            RepUtility = New RepPrintUtility
            ' The three parameter spreads must already be assigned to the form before Load runs,
            ' because they are handed straight to the new utility.
            RepUtility.sprparams1 = inputparam1
            RepUtility.sprparams2 = inputparam2
            RepUtility.sprparams3 = inputparam3

            ' Only for report ids 296, 31, 44 or 198, the month on RepPrintUtility is parsed from
            ' the text of cell (0,1) of the first parameter sheet. CDate throws on text that is
            ' not a date, which aborts the rest of the load.
            If Reportid = 296 Or Reportid = 31 Or Reportid = 44 Or Reportid = 198 Then
                RepPrintUtility.month = CDate(inputparam1.ActiveSheet.Cells(0, 1).Text)
            End If

            SetCursorMovementForSpread(SpModule, ORIENTATION.VERTICAL)
            SetCursorMovementForSpread(spPageSettings, ORIENTATION.HORIZONTAL)
            SetCursorMovementForSpread(spOrderOfDetailSec, ORIENTATION.VERTICAL)
            SetCursorMovementForSpread(SpHeaderMessage, ORIENTATION.VERTICAL)
            SetCursorMovementForSpread(SpFooterMessage, ORIENTATION.VERTICAL)
            SetCursorMovementForSpread(SpImport, ORIENTATION.VERTICAL)
            SetCursorMovementForSpread(sprImportDos, ORIENTATION.HORIZONTAL)
            SetCursorMovementForSpread(sprGrp, ORIENTATION.HORIZONTAL)

            ' Rows of sprGrp can be dragged to a new position by the user.
            sprGrp.AllowRowMove = True

            ReSetFocusIndicator(SpModule)
            ReSetFocusIndicator(spPageSettings)
            ReSetFocusIndicator(spOrderOfDetailSec)
            ReSetFocusIndicator(SpHeaderMessage)
            ReSetFocusIndicator(SpFooterMessage)
            ReSetFocusIndicator(SpImport)
            ReSetFocusIndicator(sprImportDos)
            ' Column 0 becomes read-only, cannot take focus and is skipped by Tab, so keyboard
            ' movement only lands on the other columns.
            SpModule.ActiveSheet.Columns(0).Locked = True
            SpModule.ActiveSheet.Columns(0).CanFocus = False
            SpModule.ActiveSheet.Columns(0).TabStop = False

            ' Columns 0 and 2 are locked and skipped, so only column 1 is editable; the paper
            ' combos below are placed in that column.
            spPageSettings.ActiveSheet.Columns(0).Locked = True
            spPageSettings.ActiveSheet.Columns(2).Locked = True
            spPageSettings.ActiveSheet.Columns(0).CanFocus = False
            spPageSettings.ActiveSheet.Columns(2).CanFocus = False
            spPageSettings.ActiveSheet.Columns(0).TabStop = False
            spPageSettings.ActiveSheet.Columns(2).TabStop = False

            spOrderOfDetailSec.ActiveSheet.Columns(1).Locked = True
            spOrderOfDetailSec.ActiveSheet.Columns(1).CanFocus = False
            spOrderOfDetailSec.ActiveSheet.Columns(1).TabStop = False

            Try
                ' If reading the option or converting it with CInt fails, for example on
                ' non-numeric text, the delete right falls back to 0.
                Rights2DelPrintSetting = CInt(GetOptionParameter(OPTIONGROUP.APPLICATIONS, "Allow To Delete Print Settings", False, False, Nothing, Nothing, Nothing))

            Catch ex As Exception
                Rights2DelPrintSetting = 0
            End Try

            With spPageSettings.ActiveSheet
                Dim lstcbo As ComboBoxCellType = New ComboBoxCellType
                Dim ctr As Integer = 0
                ' The pd, pg and ps fields come from a new PrintDocument, so they describe the
                ' default printer's default page settings.
                pd = New Drawing.Printing.PrintDocument
                pg = pd.DefaultPageSettings
                ps = pg.PrinterSettings
                Dim arrPaper() As String
                ctr = 0
                Dim arrVal() As String
                ' Two parallel arrays grow by one with ReDim Preserve per entry. "Custom" is
                ' always index 0, followed by each paper name the printer reports. A printer
                ' offering Letter and A4 gives {"Custom","Letter","A4"} in both arrays.
                ReDim Preserve arrPaper(ctr)
                arrPaper(ctr) = "Custom"
                ReDim Preserve arrVal(ctr)
                arrVal(ctr) = "Custom"
                ctr = ctr + 1
                For Each p In ps.PaperSizes
                    ReDim Preserve arrPaper(ctr)
                    arrPaper(ctr) = p.PaperName
                    ReDim Preserve arrVal(ctr)
                    arrVal(ctr) = p.PaperName
                    ctr = ctr + 1
                Next

                lstcbo = New ComboBoxCellType
                lstcbo.Items = arrPaper
                lstcbo.ItemData = arrVal
                ' With EditorValue.ItemData the cell value is the ItemData entry, which here is
                ' the same paper name as the displayed text.
                lstcbo.EditorValue = EditorValue.ItemData
                .Cells(ROW_PAPER_KIND, 1).CellType = lstcbo

                lstcbo = New ComboBoxCellType
                lstcbo.Items = New String() {"Portrait", "Landscape"}
                ' The integers are converted to the strings "0" and "1", so the cell holds "0" for
                ' Portrait and "1" for Landscape.
                lstcbo.ItemData = New String() {0, 1}
                lstcbo.EditorValue = EditorValue.ItemData
                .Cells(ROW_PAPER_ORIENTATION, 1).CellType = lstcbo


            End With


            ' The report id is kept in the module cell's Tag. Load and KeyDown only call
            ' InitializeAll when Val of this Tag is non-zero.
            SpModule.ActiveSheet.Cells(ROW_MODULE, COL_MODULE).Tag = Reportid

            If Not CStr(Reportid) = "" Then
                ' The title is looked up with the filter "Reportid=<id>" on UserCon, and the cell
                ' is then locked so the module cannot be edited here.
                Dim rep As New ReportsSetting("Reportid=" & Reportid, UserCon, Nothing, False)
                SpModule.ActiveSheet.Cells(ROW_MODULE, COL_MODULE).Text = rep.ReportTitle
                SpModule.ActiveSheet.Cells(ROW_MODULE, COL_MODULE).Locked = True
            End If

            ' The module cell is made active first so the check below finds it active.
            SpModule.ActiveSheet.SetActiveCell(ROW_MODULE, COL_MODULE)

            SpModule.FindForm()
            SetFocusIndicator(SpModule)
            ' SetActiveCell(ROW_MODULE, COL_MODULE) just ran, so this branch normally runs. Load passes True to
            ' InitializeAll, while the Enter key passes False.
            If SpModule.ActiveSheet.ActiveRowIndex = ROW_MODULE And SpModule.ActiveSheet.ActiveColumnIndex = COL_MODULE Then
                If Val(SpModule.ActiveSheet.Cells(SpModule.ActiveSheet.ActiveRowIndex, SpModule.ActiveSheet.ActiveColumnIndex).Tag) Then
                    InitializeAll(True)
                End If

                ' SendKeys posts a Tab to whichever control has focus, so it is processed after
                ' this handler continues rather than immediately.
                System.Windows.Forms.SendKeys.Send("{Tab}")

            End If

            ' This inner Try keeps a failure in the setting combo from stopping the centering and
            ' focus steps that follow it.
            Try
                Dim cboCell As ComboBoxCellType

                ' DirectCast throws if the setting cell is not a combo; the inner Catch reports
                ' that and lets loading go on.
                cboCell = DirectCast(SpModule.ActiveSheet.Cells(ROW_SETTING, COL_SETTING).CellType, CellType.ComboBoxCellType)
                ' "Add New" means no stored setting is chosen, so the default box is cleared.
                ' Otherwise the combo is made read-only and switched to item data before the
                ' chosen setting is loaded.
                If SpModule.ActiveSheet.Cells(ROW_SETTING, COL_SETTING).Text = "Add New" Then
                    chkDefault.Checked = False
                Else
                    cboCell.Editable = False
                    cboCell.EditorValue = EditorValue.ItemData
                    LoadSettingFromReport()

                End If
            Catch ex As Exception
                XtraMessageBox.Show(Fennoren.Win.DShopaid.Helper.Util.FormatErrorMessage(ex, ErrorMsgFormat.Detailed), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)

            End Try
            Dim u As Util
            u = New Util
            ' After centering inside the MDI parent, the cursor is put back on the setting cell so
            ' the user starts by choosing a setting.
            u.TB_CenterFormInMDI(Me.MdiParent, Me)
            SpModule.FindForm()
            SpModule.Select()
            SpModule.ActiveSheet.SetActiveCell(ROW_SETTING, COL_SETTING)
            SetFocusIndicator(SpModule)
        Catch ex As Exception
            XtraMessageBox.Show(Fennoren.Win.DShopaid.Helper.Util.FormatErrorMessage(ex, ErrorMsgFormat.Detailed), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try

    End Sub

    Private Sub BtnOpenDesign_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOpenDesign.Click
        Try
            ' The Design button opens the report through ShowReport in design mode; Preview on the
            ' toolbar uses the same routine.
            ShowReport(REPORT_MODE.DESIGN)
        Catch ex As Exception
            XtraMessageBox.Show(Fennoren.Win.DShopaid.Helper.Util.FormatErrorMessage(ex, ErrorMsgFormat.Detailed), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try

    End Sub

    Private Sub spPageSettings_ButtonClicked(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.EditorNotifyEventArgs) Handles spPageSettings.ButtonClicked
        Try

        Catch ex As Exception
            XtraMessageBox.Show(Fennoren.Win.DShopaid.Helper.Util.FormatErrorMessage(ex, ErrorMsgFormat.Detailed), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try

    End Sub

    Private Sub spPageSettings_Change(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.ChangeEventArgs) Handles spPageSettings.Change
        Try
            ' Only a change to the paper kind cell in column 1 refreshes the height and width
            ' through LoadPaperHeightAndWidth; all other edits are ignored here.
            If e.Row = ROW_PAPER_KIND And e.Column = 1 Then
                LoadPaperHeightAndWidth()
            End If


        Catch ex As Exception
            XtraMessageBox.Show(Fennoren.Win.DShopaid.Helper.Util.FormatErrorMessage(ex, ErrorMsgFormat.Detailed), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try
    End Sub

    Private Sub spPageSettings_ComboCloseUp(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.EditorNotifyEventArgs) Handles spPageSettings.ComboCloseUp
        ' After any combo in the page settings grid closes, a Tab moves on to the next cell. There
        ' is no Try here, so an error is not handled locally.
        System.Windows.Forms.SendKeys.Send("{Tab}")

    End Sub

    Private Sub SpModule_Advance(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.AdvanceEventArgs) Handles SpModule.Advance
        Try
            ' Advance fires when keyboard movement runs past the grid's edge. Moving forward jumps
            ' to the paper kind cell of the page settings grid; moving backward does nothing.
            If e.AdvanceNext Then
                spPageSettings.ActiveSheet.SetActiveCell(ROW_PAPER_KIND, 1)
                spPageSettings.Focus()
            End If
        Catch ex As Exception
            XtraMessageBox.Show(Fennoren.Win.DShopaid.Helper.Util.FormatErrorMessage(ex, ErrorMsgFormat.Detailed), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try

    End Sub

    Private Sub SpModule_ComboCloseUp(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.EditorNotifyEventArgs) Handles SpModule.ComboCloseUp
        Try
            ' Only the setting cell reacts to a combo closing.
            If e.Row = ROW_SETTING And e.Column = COL_SETTING Then
                Dim cboCell As ComboBoxCellType
                cboCell = DirectCast(SpModule.ActiveSheet.Cells(e.Row, e.Column).CellType, CellType.ComboBoxCellType)

                ' Choosing "Add New" makes the cell value the text instead of item data, resets
                ' the form with InitializeAll(False), clears the default box and keeps focus here.
                ' Picking a stored setting loads it as Load does, then tabs onward.
                If SpModule.ActiveSheet.Cells(e.Row, e.Column).Text = "Add New" Then
                    cboCell.EditorValue = CellType.EditorValue.String
                    InitializeAll(False)
                    chkDefault.Checked = False
                    SpModule.Focus()

                Else
                    cboCell.Editable = False
                    cboCell.EditorValue = EditorValue.ItemData
                    LoadSettingFromReport()
                    System.Windows.Forms.SendKeys.Send("{Tab}")

                End If

            End If
        Catch ex As Exception
            XtraMessageBox.Show(Fennoren.Win.DShopaid.Helper.Util.FormatErrorMessage(ex, ErrorMsgFormat.Detailed), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try

    End Sub

    ''' <summary>
    ''' Each grid has an Enter and Leave pair that shows and hides its focus indicator. Errors in
    ''' these handlers are discarded.
    ''' </summary>
    Private Sub SpModule_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles SpModule.Enter
        Try
            SetFocusIndicator(SpModule)

        Catch ex As Exception

        End Try

    End Sub

    Private Sub SpModule_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SpModule.KeyDown
        Try
            ' Enter on the module cell reinitializes the form when the Tag holds a non-zero report
            ' id, then tabs onward. This is the same check Load performs.
            If e.KeyCode = Keys.Enter Then
                If SpModule.ActiveSheet.ActiveRowIndex = ROW_MODULE And SpModule.ActiveSheet.ActiveColumnIndex = COL_MODULE Then
                    If Val(SpModule.ActiveSheet.Cells(SpModule.ActiveSheet.ActiveRowIndex, SpModule.ActiveSheet.ActiveColumnIndex).Tag) Then
                        InitializeAll(False)
                    End If
                    System.Windows.Forms.SendKeys.Send("{Tab}")

                End If

            End If


        Catch ex As Exception
            XtraMessageBox.Show(Fennoren.Win.DShopaid.Helper.Util.FormatErrorMessage(ex, ErrorMsgFormat.Detailed), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try
    End Sub

    Private Sub SpModule_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SpModule.KeyUp
        Try
            ' Number-pad keys return early; every other key also falls through without action.
            If e.KeyCode >= Keys.NumPad0 And e.KeyCode <= Keys.NumPad9 Then

                Return
            Else
            End If

        Catch ex As Exception
            XtraMessageBox.Show(Fennoren.Win.DShopaid.Helper.Util.FormatErrorMessage(ex, ErrorMsgFormat.Detailed), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try
    End Sub

    Private Sub SpModule_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles SpModule.Leave
        Try
            ReSetFocusIndicator(SpModule)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub spPageSettings_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles spPageSettings.Enter
        Try
            SetFocusIndicator(spPageSettings)

        Catch ex As Exception
        End Try
    End Sub

    Private Sub spPageSettings_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles spPageSettings.Leave
        Try
            ReSetFocusIndicator(spPageSettings)

        Catch ex As Exception
        End Try
    End Sub

    Private Sub spOrderOfDetailSec_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles spOrderOfDetailSec.Enter
        Try
            SetFocusIndicator(spOrderOfDetailSec)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub spOrderOfDetailSec_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles spOrderOfDetailSec.Leave
        Try
            ReSetFocusIndicator(spOrderOfDetailSec)


        Catch ex As Exception
        End Try

    End Sub

    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        Try
            ' Buttons are matched by upper-cased caption, so the text must equal these words apart
            ' from case; any other caption does nothing. Save and Save As differ only in the first
            ' argument passed to SaveSetting.
            If UCase(e.Button.Text) = "SAVE" Then
                SaveSetting(False, False)
            ElseIf UCase(e.Button.Text) = "SAVE AS" Then
                SaveSetting(True, False)
            ElseIf UCase(e.Button.Text) = "PREVIEW" Then
                ShowReport(REPORT_MODE.PREVIEW)
            ElseIf UCase(e.Button.Text) = "EXPORT" Then
                ExportSetting()
            ElseIf UCase(e.Button.Text) = "IMPORT" Then
                ImportSetting()
            ElseIf UCase(e.Button.Text) = "DELETE" Then
                DeleteSetting()
            ElseIf UCase(e.Button.Text) = "EXIT" Then
                Me.Close()
            End If


        Catch ex As Exception
            XtraMessageBox.Show(Fennoren.Win.DShopaid.Helper.Util.FormatErrorMessage(ex, ErrorMsgFormat.Detailed), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try

    End Sub

    Private Sub ImportSetting()
        Try
            ' Switches to the tab page at index 2. It clears the text and tag of every import row
            ' except the last, since the loop ends at RowCount - 2, then puts the cursor on the
            ' first file row.
            TabControl1.SelectedTabPageIndex = 2
            For i As Short = 0 To SpImport.ActiveSheet.RowCount - 2
                SpImport.ActiveSheet.Cells(i, 1).Text = ""
                SpImport.ActiveSheet.Cells(i, 1).Tag = ""

            Next
            SpImport.ActiveSheet.SetActiveCell(ROW_IMP_FILE1, 0)
            SpImport.Focus()

        Catch ex As Exception
            XtraMessageBox.Show(Fennoren.Win.DShopaid.Helper.Util.FormatErrorMessage(ex, ErrorMsgFormat.Detailed), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try

    End Sub


    Private Sub SpHeaderMessage_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles SpHeaderMessage.Enter
        ' The header and footer message grids toggle their focus indicators without a Try, unlike
        ' the other grids.
        SetFocusIndicator(SpHeaderMessage)

    End Sub

    Private Sub SpHeaderMessage_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles SpHeaderMessage.Leave
        ReSetFocusIndicator(SpHeaderMessage)

    End Sub

    Private Sub SpFooterMessage_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles SpFooterMessage.Enter
        SetFocusIndicator(SpFooterMessage)

    End Sub

    Private Sub SpFooterMessage_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles SpFooterMessage.Leave

        ReSetFocusIndicator(SpFooterMessage)

    End Sub

    Private Sub ClearImportSpread()
        Try
            ' Only the two file rows are reset, in both text and tag.
            SpImport.ActiveSheet.Cells(ROW_IMP_FILE1, 1).Text = ""
            SpImport.ActiveSheet.Cells(ROW_IMP_FILE2, 1).Text = ""
            SpImport.ActiveSheet.Cells(ROW_IMP_FILE1, 1).Tag = ""
            SpImport.ActiveSheet.Cells(ROW_IMP_FILE2, 1).Tag = ""
        Catch ex As Exception
            XtraMessageBox.Show(Fennoren.Win.DShopaid.Helper.Util.FormatErrorMessage(ex, ErrorMsgFormat.Detailed), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try
    End Sub

    Private Sub SpImport_ButtonClicked(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.EditorNotifyEventArgs) Handles SpImport.ButtonClicked
        Try
            ' A button in either file row opens file selection, and the button in the import row
            ' runs the import; buttons in any other row are ignored.
            If e.Row = ROW_IMP_FILE1 Or e.Row = ROW_IMP_FILE2 Then
                SelectImportFile()
            ElseIf e.Row = ROW_IMP_IMPORT Then
                ImportSelectedFile()
            End If

        Catch ex As Exception
            XtraMessageBox.Show(Fennoren.Win.DShopaid.Helper.Util.FormatErrorMessage(ex, ErrorMsgFormat.Detailed), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

End Class
