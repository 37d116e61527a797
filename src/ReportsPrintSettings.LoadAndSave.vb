' Loads a saved report print setting into the dialog and saves the dialog's state back as a
' setting. LoadSettingFromReport takes the report and setting chosen in the SpModule grid and
' fetches the setting record and its stored layout. It loads that layout into Rep, then fills the
' message grids through SetMessages and the page grid through DisplaySettingsFromReport.
' SaveSetting runs the reverse path inside one database transaction: it writes the messages into a
' customized setting record, updates the default flag, and stores Rep's layout as UTF-8 text in
' the matching design record. Both paths build their filters as SQL text keyed by report id and
' selectmode plus a setting name or number, escaping quoted text with SqlText.
Imports Fennoren.Win.DShopaid.Helper
Imports Fennoren.DShopaid
Imports System.Text
Imports FarPoint.Win

Partial Public Class ReportsPrintSettings
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal; for example it's
    ''' becomes it''s. Every filter in this file that quotes a setting name or selectmode passes it
    ''' through here.
    ''' </summary>
    Private Function SqlText(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

    ''' <summary>
    ''' Fills the dialog from the setting chosen in SpModule. The report id comes from the module
    ''' cell's Tag, and the setting number and name come from the Value and Text of the setting
    ''' cell. A number of 0 resets everything through InitializeAll. Otherwise the named setting is
    ''' read, its layout is loaded into Rep, and the grids and section details are refreshed from
    ''' Rep.
    ''' </summary>
    Private Sub LoadSettingFromReport()
        ' Loads the Settings From the database
        Try
            Dim Reportid As Integer
            Dim SettingNo As Short = 0
            Dim RptPrint As Data4Sql.reportsprintdesign
            Dim RptSettingPrint As Data4Sql.reportsprintdesignCustomized
            Dim SettingDetails As Object
            Dim settingname As String
            ToolBar1.Buttons(0).Enabled = True
            ' The delete button, toolbar index 5, is enabled only when the delete right equals 1;
            ' nothing here disables it otherwise.
            If Rights2DelPrintSetting = 1 Then
                ToolBar1.Buttons(5).Enabled = True
            End If
            ' Val returns 0 for a blank or non-numeric Tag, so Reportid is 0 when no report is
            ' chosen.
            Reportid = Val(SpModule.ActiveSheet.Cells(ROW_MODULE, COL_MODULE).Tag)
            SettingNo = CShort(Val(SpModule.ActiveSheet.Cells(ROW_SETTING, COL_SETTING).Value))
            settingname = Trim(SpModule.ActiveSheet.Cells(ROW_SETTING, COL_SETTING).Text)
            If SettingNo = 0 Then ' As no settings exists, initialize all the values as default
                InitializeAll(False)
            Else
                ' Inside this Try, a name equal to DEFAULT in any letter case is read from the
                ' standard setting and design tables, and any other name from the Customized
                ' tables.
                Try
                    'Retreive the Setting Details and populate the Page settings and message details
                    'Load Last Setting from Database and set it on report
                    If UCase(settingname) = "DEFAULT" Then
                        ' The setting row is found by name, not by SettingNo; its settingNo then
                        ' selects the design row. If either lookup throws, the catch below reports
                        ' it and leaves.
                        SettingDetails = New Data4Sql.reportssprintsetting("Reportid=" & Reportid & " And " & "SettingName='" & SqlText(settingname) & "' And Selectmode='" & SqlText(selectmode) & "'", Util.UserCon, Nothing, False)
                        RptPrint = New Data4Sql.reportsprintdesign("Reportid=" & Reportid & " And " & "SettingNo='" & SettingDetails.settingNo & "' And Selectmode='" & SqlText(selectmode) & "'", Util.UserCon, Nothing, False)
                        'Set the print design
                        encoding = New System.Text.UTF8Encoding
                        ' The design is stored as text, so it is encoded as UTF-8 into a memory
                        ' stream that LoadLayout can read; this reverses the decode done in
                        ' SaveSetting.
                        Rep.LoadLayout(New System.IO.MemoryStream(encoding.GetBytes(RptPrint.Design.ToString)))
                        SetMessages(SettingDetails)
                    Else
                        SettingDetails = New Data4Sql.reportssprintsettingsCustomized("Reportid=" & Reportid & " And " & "SettingName='" & SqlText(settingname) & "' And Selectmode='" & SqlText(selectmode) & "'", Util.UserCon, Nothing, False)
                        RptSettingPrint = New Data4Sql.reportsprintdesignCustomized("Reportid=" & Reportid & " And " & "SettingNo='" & SettingDetails.settingNo & "' And Selectmode='" & SqlText(selectmode) & "'", Util.UserCon, Nothing, False)
                        'Set the print design
                        encoding = New System.Text.UTF8Encoding
                        Rep.LoadLayout(New System.IO.MemoryStream(encoding.GetBytes(RptSettingPrint.Design.ToString)))
                        SetMessages(SettingDetails)
                    End If

                    ' The checkbox mirrors the stored isdefault flag of whichever record was read.
                    If SettingDetails.isdefault Then
                        chkDefault.Checked = True
                    Else
                        chkDefault.Checked = False
                    End If
                Catch ex As Exception
                    ' The method leaves here, so the title, page grid and section details keep
                    ' their previous values.
                    DevExpress.XtraEditors.XtraMessageBox.Show("Unable to retreive the selected setting details")
                    Exit Sub
                End Try
                Me.Text = "Report Print Design - " & SettingDetails.settingname
                If SettingDetails.Isdefault = 1 Then
                    chkDefault.Checked = True
                Else
                    chkDefault.Checked = False
                End If
                ' Both read from Rep, so they must run after LoadLayout has applied the stored
                ' layout.
                DisplaySettingsFromReport()
                SetSectionDetails()
            End If
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show(Util.FormatErrorMessage(ex, ErrorMsgFormat.Detailed), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' SettingRecord is late bound, so both setting record types can be passed. Each must expose
    ''' the three header and three footer message fields.
    ''' </summary>
    Private Sub SetMessages(ByVal SettingRecord As Object)
        'Deswscription: gets the header and footer message details
        Dim spHead As FarPoint.Win.Spread.SheetView
        Dim spFoot As FarPoint.Win.Spread.SheetView
        ' Any member missing on the late-bound record raises here and is reported, and the cells
        ' after it stay unchanged.
        Try
            ' Row i (0 to 2) of each grid holds message i+1 in column COL_MESSAGE. SaveSetting
            ' reads the same cells back, so the two row layouts must stay in step.
            spHead = SpHeaderMessage.ActiveSheet
            spHead.Cells(0, COL_MESSAGE).Text = SettingRecord.headermessage1
            spHead.Cells(1, COL_MESSAGE).Text = SettingRecord.headermessage2
            spHead.Cells(2, COL_MESSAGE).Text = SettingRecord.headermessage3
            spHead = Nothing
            spFoot = SpFooterMessage.ActiveSheet
            spFoot.Cells(0, COL_MESSAGE).Text = SettingRecord.footermessage1
            spFoot.Cells(1, COL_MESSAGE).Text = SettingRecord.footermessage2
            spFoot.Cells(2, COL_MESSAGE).Text = SettingRecord.footermessage3
            spFoot = Nothing
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show(Util.FormatErrorMessage(ex, ErrorMsgFormat.Detailed), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Copies Rep's page settings into spPageSettings: paper kind, size and orientation in column
    ''' 1, and the four margins in column 3.
    ''' </summary>
    Private Sub DisplaySettingsFromReport()
        'Description: Displays The Details of report print setting entered by the user
        Dim spPage As FarPoint.Win.Spread.SheetView
        Dim Detail As DevExpress.XtraReports.UI.DetailBand
        Dim memsize As String
        Try
            ' PaperKind is shown by its enum name, which is why the check below compares against
            ' CUSTOM after ToUpper.
            Me.spPageSettings.ActiveSheet.Cells(ROW_PAPER_KIND, 1).Text = Rep.PaperKind.ToString

            If Me.spPageSettings.ActiveSheet.Cells(ROW_PAPER_KIND, 1).Text.ToUpper() = "CUSTOM" Then
                ' Only a custom size is read from Rep, divided by 100, so a PageSize height of
                ' 1100 shows as 11. Named kinds take their sizes from LoadPaperHeightAndWidth.
                Me.spPageSettings.ActiveSheet.Cells(ROW_PAPER_HEIGHT, 1).Text = Rep.PageSize.Height / 100
                Me.spPageSettings.ActiveSheet.Cells(ROW_PAPER_WIDTH, 1).Text = Rep.PageSize.Width / 100
            Else
                LoadPaperHeightAndWidth()
            End If
            If Rep.Landscape Then
                ' The orientation cell holds 1 for landscape and 0 for portrait.
                Me.spPageSettings.ActiveSheet.Cells(ROW_PAPER_ORIENTATION, 1).Value = 1
            Else
                Me.spPageSettings.ActiveSheet.Cells(ROW_PAPER_ORIENTATION, 1).Value = 0
            End If
            ' Margins are divided by 100 as well, so a top margin of 50 shows as 0.5.
            Me.spPageSettings.ActiveSheet.Cells(ROW_TOP_MARGIN, 3).Text = Rep.Margins.Top / 100
            Me.spPageSettings.ActiveSheet.Cells(ROW_BOTTOM_MARGIN, 3).Text = Rep.Margins.Bottom / 100
            Me.spPageSettings.ActiveSheet.Cells(ROW_LEFT_MARGIN, 3).Text = Rep.Margins.Left / 100
            Me.spPageSettings.ActiveSheet.Cells(ROW_RIGHT_MARGIN, 3).Text = Rep.Margins.Right / 100

            memsize = ""
            Detail = Rep.Bands(DevExpress.XtraReports.UI.BandKind.Detail)

        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show(Util.FormatErrorMessage(ex, ErrorMsgFormat.Detailed), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the dialog as a customized setting. With IsSaveAs, the user is asked for a name and a
    ''' new record is created. Otherwise the number in the setting cell picks the record, and 0
    ''' means a new one. IsDosSetting is passed on to SaveSettingsToReport and can stop the layout
    ''' from being stored.
    ''' </summary>
    Private Sub SaveSetting(ByVal IsSaveAs As Boolean, Optional ByVal IsDosSetting As Boolean = False)
        'Description: Saves the Report Settings
        Dim Trans As System.Data.IDbTransaction
        Dim Con As System.Data.IDbConnection
        Dim ds As DataSet
        Dim newsetting As Boolean = False
        Dim Reportid As Integer
        Dim SettingNo As Integer
        Dim SettingDetails As Data4Sql.reportssprintsettingsCustomized
        Dim RptSettingDesign As Object
        Dim SettingName As String
        Try
            Reportid = Val(SpModule.ActiveSheet.Cells(ROW_MODULE, COL_MODULE).Tag)
            ' Val gives 0 when no report is chosen, so the save stops and focus returns to the
            ' module cell.
            If Reportid = 0 Then
                DevExpress.XtraEditors.XtraMessageBox.Show("Select the Reports and Setting to Save", MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
                SpModule.ActiveSheet.SetActiveCell(ROW_MODULE, COL_MODULE)
                SpModule.Focus()
                Exit Sub
            End If
            If IsSaveAs Then
                SettingNo = 0
                ' InputBox returns an empty string when cancelled, and the name check below
                ' rejects it.
                SettingName = InputBox("Enter the setting name ", MsgHeader)
            Else
                SettingNo = CInt(Val(SpModule.ActiveSheet.Cells(ROW_SETTING, COL_SETTING).Value))
                If Val(SpModule.ActiveSheet.Cells(ROW_SETTING, COL_SETTING).Value) = 0 Then
                    SettingNo = 0
                End If

                ' A blank cell or the Add New placeholder is not a usable name.
                If SpModule.ActiveSheet.Cells(ROW_SETTING, COL_SETTING).Text = "" Or Trim(SpModule.ActiveSheet.Cells(ROW_SETTING, COL_SETTING).Text) = "Add New" Then
                    DevExpress.XtraEditors.XtraMessageBox.Show("Enter the Setting Name to Save", MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    SpModule.ActiveSheet.SetActiveCell(ROW_SETTING, COL_SETTING)
                    SpModule.Focus()
                    Exit Sub
                End If
                SettingName = Trim(SpModule.ActiveSheet.Cells(ROW_SETTING, COL_SETTING).Text)
                ' The name DEFAULT, in any letter case, is refused here.
                If UCase(SettingName) = "DEFAULT" Then
                    DevExpress.XtraEditors.XtraMessageBox.Show("Enter the Valid Setting Name to Save", MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    SpModule.ActiveSheet.SetActiveCell(ROW_SETTING, COL_SETTING)
                    SpModule.Focus()
                    Exit Sub
                End If

            End If
            ' This check covers both paths, notably the empty name returned from a cancelled
            ' InputBox.
            If SettingName = "" Or UCase(SettingName) = "DEFAULT" Then
                DevExpress.XtraEditors.XtraMessageBox.Show("Invalid Setting Name", MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' Params is created on demand so that reportid is set before the validation reads Rep.
            If Rep.Params Is Nothing Then
                Rep.Params = New PrintParams
            End If
            Rep.Params.reportid = Reportid
            ' A non-empty message means the validation failed, and the save aborts before any
            ' connection is opened.
            Dim errormsg As String = RepUtility.ValidateOrgAndSoftwareByInfo(Rep)
            If errormsg <> "" Then
                DevExpress.XtraEditors.XtraMessageBox.Show("Unable To Save Report" & vbNewLine & errormsg, MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' All writes from here on go through Con and Trans, so nothing is committed unless the
            ' layout branch reaches Trans.Commit.
            Con = Util.GetConnection
            Con.Open()
            Trans = Con.BeginTransaction
            If SettingNo = 0 Then ' Check whether setting name already exists or not
                Try
                    ' For a new setting, a successful lookup means the name is taken, so the
                    ' transaction is rolled back and the method exits. This lookup runs on
                    ' Util.UserCon, not on Trans.
                    SettingDetails = New Data4Sql.reportssprintsettingsCustomized("SettingName='" & SqlText(SettingName) & "' And Reportid=" & Reportid & " And Selectmode='" & SqlText(selectmode) & "'", Util.UserCon, Nothing, False)
                    DevExpress.XtraEditors.XtraMessageBox.Show(SettingName & " is Already Exists", MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    SpModule.ActiveSheet.SetActiveCell(ROW_SETTING, COL_SETTING)
                    SpModule.Focus()
                    Trans.Rollback()
                    Con.Close()
                    Exit Sub
                Catch ex2 As reportssprintsettingsCustomizedNotFoundException
                    newsetting = True ' No Setting By the Same Name Was Found
                    ' subtotalexists is True when the first reportaction row for this report and
                    ' selectmode has a non-empty SummaryRowsVisible, and False when there is no
                    ' row.
                    ds = Util.GetDataSet4Query("Select * From reportaction Where Reportid = " & Reportid & " and selectmode='" & SqlText(selectmode) & "'", Util.UserCon, Nothing)
                    If ds.Tables(0).Rows.Count = 0 Then
                        subtotalexists = False
                    Else
                        subtotalexists = IIf(ds.Tables(0).Rows(0)("SummaryRowsVisible").ToString() <> "", True, False)
                    End If
                End Try

            End If

            ' A new record takes the highest stored setting number for this report and selectmode
            ' plus one, so 4 becomes 5. An existing record reloads both its setting row and its
            ' design row by number within Trans.
            If SettingNo = 0 Then
                If UCase(SettingName) <> "DEFAULT" Then
                    SettingDetails = New Data4Sql.reportssprintsettingsCustomized(Con, Trans)
                    RptSettingDesign = New Data4Sql.reportsprintdesignCustomized(Con, Trans)
                    SettingNo = Data4Sql.reportssprintsettingsCustomized.GetLastSettingNo(Val(SpModule.ActiveSheet.Cells(ROW_MODULE, COL_MODULE).Tag), selectmode, Con, Trans) + 1
                End If
            Else
                If UCase(SettingName) <> "DEFAULT" Then
                    SettingDetails = New Data4Sql.reportssprintsettingsCustomized("SettingNo=" & SettingNo & " And Reportid=" & Reportid & " And Selectmode='" & SqlText(selectmode) & "'", Con, Trans, False)
                    RptSettingDesign = New Data4Sql.reportsprintdesignCustomized("SettingNo=" & SettingNo & " And Reportid=" & Reportid & " And Selectmode='" & SqlText(selectmode) & "'", Con, Trans, False)
                End If
            End If
            SettingDetails.settingno = SettingNo
            SettingDetails.settingname = SettingName
            SettingDetails.reportid = Reportid
            SettingDetails.selectmode = selectmode
            ' These are the same grid cells that SetMessages fills, so a loaded setting saves back
            ' unchanged unless edited.
            SettingDetails.headermessage1 = SpHeaderMessage.ActiveSheet.Cells(0, COL_MESSAGE).Text
            SettingDetails.headermessage2 = SpHeaderMessage.ActiveSheet.Cells(1, COL_MESSAGE).Text
            SettingDetails.headermessage3 = SpHeaderMessage.ActiveSheet.Cells(2, COL_MESSAGE).Text
            SettingDetails.footermessage1 = SpFooterMessage.ActiveSheet.Cells(0, COL_MESSAGE).Text
            SettingDetails.footermessage2 = SpFooterMessage.ActiveSheet.Cells(1, COL_MESSAGE).Text
            SettingDetails.footermessage3 = SpFooterMessage.ActiveSheet.Cells(2, COL_MESSAGE).Text


            Dim Condition As String = "SettingNo = " & SettingDetails.settingno & " And Reportid = " & SettingDetails.reportid
            ' This writes the setting row within Trans; it stays uncommitted until the commit
            ' below.
            SettingDetails.Update()


            ' IsDefault is cleared for every setting of this report and selectmode before it is
            ' set on this one, which leaves at most one default in the table. An unchecked box
            ' leaves the stored flags as they are.
            If chkDefault.Checked = True Then
                If UCase(SettingName) = "DEFAULT" Then
                    Util.Update("REPORTSSPRINTSETTINGS", "IsDefault=0", Con, Trans, "Selectmode='" & SqlText(selectmode) & "' And Reportid=" & Reportid, Nothing)
                    Util.Update("REPORTSSPRINTSETTINGS", "IsDefault=1", Con, Trans, "SettingNo=" & SettingNo & " And Reportid=" & Reportid & " and Selectmode='" & SqlText(selectmode) & "'", Nothing)
                Else
                    Util.Update("REPORTSSPRINTSETTINGSCustomized", "IsDefault=0", Con, Trans, "Selectmode='" & SqlText(selectmode) & "' And Reportid=" & Reportid, Nothing)
                    Util.Update("REPORTSSPRINTSETTINGSCustomized", "IsDefault=1", Con, Trans, "SettingNo='" & SettingNo & "' And Reportid=" & Reportid & " and Selectmode='" & SqlText(selectmode) & "'", Nothing)
                End If
            End If
            ' The check below reads isvalidsetting and Tlength after this call.
            SaveSettingsToReport(newsetting, IsDosSetting)

            ' A new DOS setting that failed validation, or whose Tlength times 10 exceeds 780
            ' (e.g. 79 gives 790), saves no layout. This branch does not commit, and the setting
            ' cell returns to "Add New", which the reload below keeps.
            If newsetting And IsDosSetting AndAlso ((isvalidsetting = False) Or (Tlength * 10 > 780)) Then
                SpModule.ActiveSheet.Cells(ROW_SETTING, COL_SETTING).Value = 0
                SpModule.ActiveSheet.Cells(ROW_SETTING, COL_SETTING).Tag = 0
                SpModule.ActiveSheet.Cells(ROW_SETTING, COL_SETTING).Text = "Add New"
                SettingName = "Add New" : SettingNo = 0
            Else
                ' Set the print design
                RptSettingDesign.SettingNo = SettingNo
                ' Besides the stored copy, the layout is also written to Design.Repx, a relative
                ' path resolved against the process working directory.
                Rep.SaveLayout("Design.Repx")
                Dim ms As New System.IO.MemoryStream
                Try
                    ' The empty Catch lets the save continue when Dsprint is already Nothing or
                    ' its disposal fails.
                    Rep.Dsprint.Dispose()
                    Rep.Dsprint = Nothing
                Catch ex As Exception

                End Try
                ' Rep is detached from its data before the layout is serialized into ms.
                Rep.DataSource = Nothing
                Rep.SaveLayout(ms)
                ' The bytes are decoded as UTF-8 text to fit the Design field, which
                ' LoadSettingFromReport encodes back into bytes.
                Dim bytes As Byte() = ms.ToArray()
                encoding = New System.Text.UTF8Encoding
                RptSettingDesign.reportid = Reportid
                RptSettingDesign.selectmode = selectmode
                RptSettingDesign.Design = encoding.GetString(bytes)
                RptSettingDesign.Update()
                ' This is the only commit; every record written above becomes permanent here
                ' together.
                Trans.Commit()
                DevExpress.XtraEditors.XtraMessageBox.Show("Settings have been saved successfully", MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            Con.Close()
            ' With Trans and Con cleared, a failure during the reload steps below skips the
            ' rollback and close in the catch block.
            Trans = Nothing
            Con = Nothing
            ' Reloads the setting list and selects the saved setting, or "Add New" when nothing was
            ' saved. It then raises the close-up handler so the dialog reloads the setting as if
            ' the user had picked it.
            LoadSettingName(False)
            ' The Text and Value are written after LoadSettingName so that the cell holds the name
            ' and number LoadSettingFromReport reads.
            SpModule.ActiveSheet.Cells(ROW_SETTING, COL_SETTING).Text = SettingName
            SpModule.ActiveSheet.Cells(ROW_SETTING, COL_SETTING).Value = SettingNo
            SpModule_ComboCloseUp(SpModule, New FarPoint.Win.Spread.EditorNotifyEventArgs(Nothing, SpModule, 1, 1))

        Catch ex As Exception
            ' Trans is Nothing when the failure came before BeginTransaction or after the reload
            ' began, so only open work is rolled back.
            If Not Trans Is Nothing Then
                Trans.Rollback()
                Trans = Nothing
            End If
            If Not Con Is Nothing Then
                Con.Close()
                Con = Nothing
            End If

            DevExpress.XtraEditors.XtraMessageBox.Show(Util.FormatErrorMessage(ex, ErrorMsgFormat.Detailed), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

End Class
