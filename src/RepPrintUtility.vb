' Builds a DevExpress report from a stored layout, fills it with data and prints or previews it.
' WindowsPrint is the entry point: it chooses the default or customized print setting, loads the
' layout and a ReportAction that names the stored procedure, and copies the caller's parameters
' into the report. SetAllInfoToReport then fetches the dataset and appends helper tables:
' organization, messages, input-grid values, months, and previous-month captions for some reports.
' It binds the result to the report, and ArrangeDetailTable then rewrites detail rows for section
' headings, free quantities and discount lines. Report 32 builds its data from the shared Dswin
' dataset and stamps cheque presented dates, either while the data is prepared or just before a
' direct print, depending on an option. The helper tables read the three spread grids and the
' shared month field, so these must be set before WindowsPrint runs.
Imports Fennoren.DShopaid.Data4Sql
Imports Fennoren.Win.DShopaid.Helper
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraPrinting
Imports Fennoren.DShopaid
Imports fennoren.Win.Shopaid
Imports FarPoint.Win.Spread
Public Class RepPrintUtility
    ''' <summary>
    ''' Fills the first column (SoftwareBy) of the organization table that AddOrgInfoTable builds.
    ''' </summary>
    Public Const WONDERTEXT As String = "Sf-Fennoren(Ph:000-00000000)"

    ''' <summary>
    ''' The constructor's private copy of the caller's parameters; WindowsPrint copies it again into
    ''' the report's own parameter collection.
    ''' </summary>
    Private ParamColl As MyParameterCollection
    Private SettingName As String
    Private PrintMode As WINPRINTMODE
    Private PrinterName As String
    Private WithPreview As Boolean
    ''' <summary>
    ''' Handed to the report as its print-count criteria, next to the print-count table from
    ''' ReportAction.
    ''' </summary>
    Private PrintCntCriteria As String
    Private TCon As System.Data.IDbConnection
    Private DontOpenCashDrawer As Boolean
    ''' <summary>
    ''' Set to 2 when the first data row's PrintCount is above zero and 1 otherwise; it stays 0 when
    ''' that lookup fails.
    ''' </summary>
    Private nOrgCopy As Short
    ''' <summary>
    ''' The first non-empty parameter value, or else the select mode; it forms part of the temporary
    ''' file name in RepPrintProgress.
    ''' </summary>
    Private TransNo As String
    ''' <summary>
    ''' Created and disposed inside WindowsPrint, so it holds a live report only while that method
    ''' runs.
    ''' </summary>
    Public Rep As Fennoren.Win.Dshopaid.WindowsReportDesigner.ReportsPrintDesigner
    Private Reportid As Integer
    ''' <summary>
    ''' XML dataset text for report 295; when it is non-empty it replaces the stored procedure call.
    ''' </summary>
    Private RXml As String
    Private SelMode As String
    ''' <summary>
    ''' AddInputParameterInfoTable reads all three grids without checking them, so each must be set
    ''' before data is prepared. Report 32 also reads cells (0,1), (1,1) and (2,1) of the first
    ''' grid.
    ''' </summary>
    Public sprparams1 As FarPoint.Win.Spread.FpSpread
    Public sprparams2 As FarPoint.Win.Spread.FpSpread
    Public sprparams3 As FarPoint.Win.Spread.FpSpread
    Public bmode4bchallan As Boolean = False
    Public BankLoc As String
    Public Chqdate As Date
    ''' <summary>
    ''' Filter text for report 32 that selects unpresented cheques up to the grid date for one
    ''' collecting bank; it is passed quoted to dsp_FaBankChallanPrintAll.
    ''' </summary>
    Public ThisPrintCntCriteria As String
    ''' <summary>
    ''' Both tables map receipt number to receipt date for the rows selected in report 32.
    ''' SetAllInfoToReport rebuilds them, and the cheque-date updates read them.
    ''' </summary>
    Public RInfo4FA As New Hashtable
    Public RInfo4Cust As New Hashtable
    Private sCriteria As String
    Private bankchallan As BankChallanPrintInfo
    ''' <summary>
    ''' Passed as the transaction to ExecuteSP and BankChallanPrintInfo in the report 32 updates.
    ''' </summary>
    Private trans As IDbTransaction
    ''' <summary>
    ''' A class-level loop variable that both For Each loops over the receipt tables share.
    ''' </summary>
    Private key As String
    ''' <summary>
    ''' Report 32 prints a copy of this shared dataset instead of a stored procedure result, so it
    ''' must be filled before printing.
    ''' </summary>
    Public Shared Dswin As DataSet
    Public Shared mode As Integer
    ''' <summary>
    ''' The base date for the month table of report 198 and for the previous-month captions. Its
    ''' default Date value counts as unset in GetPreviounMonthName4ss.
    ''' </summary>
    Public Shared month As Date
    ''' <summary>
    ''' Comma-separated bill numbers; report 277 keeps only the rows whose bnumber equals one of
    ''' them.
    ''' </summary>
    Private SelectedBillPrint As String
    Private SelectedBillArray As String()
    ''' <summary>
    ''' Leaves every field at its default (Reportid 0, grids Nothing), so only helpers that don't
    ''' read those fields work on an object built this way.
    ''' </summary>
    Public Sub New()
        Try

        Catch err As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show(Util.FormatErrorMessage(err, ErrorMsgFormat.TechnicalAndFriendly), modFTP.msgheader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    ' v6.4.0 StrXml Added
    Public Sub New(ByVal ParamColl As MyParameterCollection, ByVal Reportid As Integer, ByVal Selectmode As String, ByVal SettingName As String, ByVal PrintMode As WINPRINTMODE, ByVal PrinterName As String, ByVal WithPreview As Boolean, Optional ByVal PrintCntCriteria As String = "", Optional ByVal TCon As System.Data.IDbConnection = Nothing, Optional ByVal sprparam1 As FarPoint.Win.Spread.FpSpread = Nothing, Optional ByVal sprparam2 As FarPoint.Win.Spread.FpSpread = Nothing, Optional ByVal sprparam3 As FarPoint.Win.Spread.FpSpread = Nothing, Optional ByVal StrXml As String = "", Optional ByVal SelectedBillPrint As String = "")
        ' Errors are shown in a message box rather than thrown, so a failure here leaves the
        ' fields after the failing step unset while the object is still returned.
        Try

            Dim Param As MyParameter
            Me.ParamColl = New MyParameterCollection
            ' Each parameter is rebuilt into a new collection, so later additions to the report's
            ' parameters don't change the caller's collection.
            If (ParamColl Is Nothing) = False Then
                For Each Param In ParamColl
                    ' Takes the first parameter whose value converts to a non-empty string. A
                    ' value CStr can't convert jumps to the catch and ends construction early.
                    If TransNo = "" Then TransNo = CStr(Param.parameterValue)
                    Me.ParamColl.Add(New MyParameter(Param.ParameterName, Param.parameterValue))
                Next
            End If
            ' With no parameters, or only empty values, the select mode stands in as TransNo.
            If TransNo = "" Then
                TransNo = Selectmode
            End If

            Me.Reportid = Reportid
            SelMode = Selectmode
            Me.SettingName = SettingName
            Me.PrintMode = PrintMode
            Me.PrinterName = PrinterName
            Me.WithPreview = WithPreview
            Me.PrintCntCriteria = PrintCntCriteria
            sprparams1 = sprparam1
            sprparams2 = sprparam2
            sprparams3 = sprparam3
            Me.TCon = TCon
            RXml = StrXml
            Me.SelectedBillPrint = SelectedBillPrint
            Me.SelectedBillArray = SelectedBillArray
        Catch err As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show(Util.FormatErrorMessage(err, ErrorMsgFormat.TechnicalAndFriendly), modFTP.msgheader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Runs the whole print: loads the setting, layout and ReportAction, prepares data through
    ''' SetAllInfoToReport, then previews or prints, and finally tears everything down, including
    ''' the current thread.
    ''' </summary>
    Public Sub WindowsPrint()
        Dim boolsetup As Boolean
        Try
            Dim DsPrint As DataSet
            Rep = New ReportsPrintDesigner
            Rep.PrintingSystem.ShowMarginsWarning = False
            ' A connection is opened only when none was passed; boolsetup records this so the
            ' Finally block disposes only a connection this method created.
            If (TCon Is Nothing) Then TCon = Util.GetConnection() : TCon.Open() : boolsetup = True
            Dim objtmp As Object
            Try
                ' "DEFAULT" in any letter case reads the standard setting tables, and any other
                ' name reads the customized ones. Single quotes in the name and select mode are
                ' doubled before they go into the filter.
                If UCase(SettingName) = "DEFAULT" Then
                    objtmp = New reportssprintsetting("Reportid=" & Reportid & " And SettingName='" & Replace(SettingName, "'", "''") & "' And Selectmode='" & Replace(SelMode, "'", "''") & "'", TCon, Nothing, False)
                Else
                    objtmp = New reportssprintsettingsCustomized("Reportid=" & Reportid & " And SettingName='" & Replace(SettingName, "'", "''") & "' And Selectmode='" & Replace(SelMode, "'", "''") & "'", TCon, Nothing, False)
                End If
            Catch ex As Exception
                DevExpress.XtraEditors.XtraMessageBox.Show("Invalid Print Setting", modFTP.msgheader, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                If UCase(SettingName) = "DEFAULT" Then
                    ' The setting row's SettingNo picks the layout. Its Design text is encoded as
                    ' UTF-8 into a memory stream because LoadLayout reads a stream.
                    Dim reportsprintdesign As reportsprintdesign = New reportsprintdesign("Reportid=" & Reportid & " And SettingNo='" & objtmp.SettingNo & "' And Selectmode='" & Replace(SelMode, "'", "''") & "'", TCon, Nothing, False)
                    Dim encoding As New System.Text.UTF8Encoding
                    Rep.LoadLayout(New System.IO.MemoryStream(encoding.GetBytes(reportsprintdesign.Design.ToString)))
                Else
                    Dim reportsprintdesignCustomized As reportsprintdesignCustomized = New reportsprintdesignCustomized("Reportid=" & Reportid & " And SettingNo='" & objtmp.SettingNo & "' And Selectmode='" & Replace(SelMode, "'", "''") & "'", TCon, Nothing, False)
                    Dim encoding As New System.Text.UTF8Encoding
                    Rep.LoadLayout(New System.IO.MemoryStream(encoding.GetBytes(reportsprintdesignCustomized.Design.ToString)))
                End If
            Catch ex As Exception
                DevExpress.XtraEditors.XtraMessageBox.Show("Invalid Print Setting", modFTP.msgheader, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Dim RptPrintMaster As ReportAction
            Try
                ' Keyed by the setting row's report id and select mode; it supplies the procedure
                ' name and print-count table. Passing it on stops SetAllInfoToReport from loading
                ' it a second time.
                RptPrintMaster = New ReportAction("Reportid=" & objtmp.reportid & " and selectmode='" & objtmp.selectmode & "'", TCon, Nothing, False)
            Catch ex As Exception
                DevExpress.XtraEditors.XtraMessageBox.Show("Invalid Print Setting", modFTP.msgheader, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Rep.Params = New PrintParams
            Rep.Params.StoredProcedureName = RptPrintMaster.ProcName
            ' Exactly three header and three footer messages; AddMessageInfoTable turns them into
            ' HeaderMessage1..3 and FooterMessage1..3.
            Rep.Params.HeaderMessages = New String() {objtmp.headermessage1, objtmp.headermessage2, objtmp.headermessage3}
            Rep.Params.FooterMessages = New String() {objtmp.FooterMessage1, objtmp.FooterMessage2, objtmp.FooterMessage3}
            ' With a single result table, AssignResultSetNames turns this into the table name "1
            ' Detail Section".
            Rep.Params.ResultNames = "Detail Section"
            Rep.Params.Parameters = New MyParameterCollection
            Dim APrevMonths As New MyParameterCollection
            Dim Param As MyParameter
            For Each Param In ParamColl
                APrevMonths.Add(New MyParameter(Param.ParameterName, Param.parameterValue))
                Rep.Params.Parameters.Add(New MyParameter(Param.ParameterName, Param.parameterValue))
            Next
            Rep.Params.PrintCountCriteria = PrintCntCriteria
            Rep.Params.PrintCountTable = RptPrintMaster.PrintCountTable
            ' DsPrint is filled by reference. If SetAllInfoToReport fails it only shows a message,
            ' and DsPrint may stay Nothing or be partly built.
            SetAllInfoToReport(Rep, DsPrint, TCon, RptPrintMaster)

            nOrgCopy = 0
            ' A missing table, row or PrintCount column is swallowed here and leaves nOrgCopy at
            ' 0.
            Try
                If DsPrint.Tables(0).Rows(0).Item("PrintCount") > 0 Then
                    nOrgCopy = 2
                Else
                    nOrgCopy = 1
                End If
            Catch ex As Exception
            End Try
            Rep.RequestParameters = False
            Rep.PrintingSystem.ShowPrintStatusDialog = False
            Rep.PrinterName = PrinterName
            Rep.Dsprint = DsPrint
            Rep.PrintingSystem.ShowMarginsWarning = False

            ' Preview hides one built-in command, routes print commands through
            ' PrintCommandHandler with the report's parameters, and then runs a message loop on
            ' this thread. That loop blocks until its context is exited.
            If WithPreview Then
                Rep.PrintingSystem.SetCommandVisibility(CType(24, PrintingSystemCommand), CommandVisibility.None)
                Rep.PrintingSystem.AddCommandHandler(New PrintCommandHandler(Rep.Params))
                Rep.ShowPreview()
                System.Windows.Forms.Application.Run(New System.Windows.Forms.ApplicationContext)
            Else

                ' Report 32 with option value 1 stamps cheque presented dates only on a direct
                ' print; value 0 is handled earlier, inside SetAllInfoToReport.
                If Reportid = 32 Then
                    If Val(Util.GetOptionParameter(4, "Update Cheque Presented Date", True, False, Nothing, Nothing, Nothing)) = 1 Then
                        ' The grid date is formatted MM/dd/yy and the bank code comes from the Tag
                        ' of cell (1,1) through Val. For example, a Tag of "12" gives
                        ' CollectingBankCode='12'.
                        ThisPrintCntCriteria = "ChequeDate<='" & Format(sprparams1.ActiveSheet.Cells(0, 1).Value, "MM/dd/yy") & "' and CollectingBankCode='" & Val(sprparams1.ActiveSheet.Cells(1, 1).Tag) & "'and TransactionValidity=0 and collectionstatus = 'U' and chequepresenteddate is null"
                        Chqdate = sprparams1.ActiveSheet.Cells(0, 1).Value
                        BankLoc = sprparams1.ActiveSheet.Cells(2, 1).Value

                        ' For each customer receipt, the FacPack option first sends the challan
                        ' row (Source 1) to the stored procedure, with the criteria wrapped in
                        ' quotes and inner quotes doubled. The CCheques row for that receipt date
                        ' and TransNo then gets the presented date.
                        For Each key In RInfo4Cust.Keys
                            If Util.GetOptionParameter(9, "Live Statistics Updation In FacPack", False, False, Nothing, Nothing, Nothing) Then
                                Dim ChallanParams As New MyParameterCollection
                                ChallanParams.Add(New MyParameter("@Criteria", "'" & Replace(ThisPrintCntCriteria, "'", "''") & "'"))
                                ChallanParams.Add(New MyParameter("@PrintDate", Chqdate))
                                ChallanParams.Add(New MyParameter("@Source", 1))
                                ChallanParams.Add(New MyParameter("@VoucherNo", key))
                                ChallanParams.Add(New MyParameter("@VoucherDate", RInfo4Cust(key)))
                                Util.ExecuteSP("dsp_FaBankChallanPrintAll", ChallanParams, TCon, trans)
                            End If
                            Util.Update("CCheques", "ChequePresentedDate='" & Util.FormatDateParameter(Chqdate) & "'", TCon, Nothing, " Receiptdate='" & Util.FormatDateParameter(RInfo4Cust(key)) & "' and TransNo='" & Replace(key, "'", "''") & "'", Nothing)
                        Next

                        ' FA-linked receipts use Source 2 and update FAChequeDetail with voucher
                        ' id 3. The key is placed unquoted as VoucherNumber, so it must be numeric
                        ' text.
                        For Each key In RInfo4FA.Keys
                            If Util.GetOptionParameter(9, "Live Statistics Updation In FacPack", False, False, Nothing, Nothing, Nothing) Then
                                Dim ChallanParams As New MyParameterCollection
                                ChallanParams.Add(New MyParameter("@Criteria", "'" & Replace(ThisPrintCntCriteria, "'", "''") & "'"))
                                ChallanParams.Add(New MyParameter("@PrintDate", Chqdate))
                                ChallanParams.Add(New MyParameter("@Source", 2))
                                ChallanParams.Add(New MyParameter("@VoucherNo", key))
                                ChallanParams.Add(New MyParameter("@VoucherDate", RInfo4FA(key)))
                                Util.ExecuteSP("dsp_FaBankChallanPrintAll", ChallanParams, TCon, trans)
                            End If
                            Util.Update("FAChequeDetail", "ChequePresentedDate='" & Util.FormatDateParameter(Chqdate) & "'", TCon, Nothing, " VoucherId=3 and VoucherDate='" & Util.FormatDateParameter(RInfo4FA(key)) & "' and VoucherNumber=" & key, Nothing)
                        Next
                        bankchallan = New BankChallanPrintInfo(TCon, trans)
                        ' This stores the date as dd/MM/yy, while the criteria above use MM/dd/yy.
                        bankchallan.ChequePresentedDate = Format(Chqdate, "dd/MM/yy")
                        bankchallan.Update()
                    End If
                End If
                Rep.Print()
            End If
            ' This closes the connection even when the caller supplied it; TCon is then Nothing,
            ' so the Finally block skips its own disposal.
            TCon.Close()
            TCon = Nothing

        Catch Err As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show(Util.FormatErrorMessage(Err, ErrorMsgFormat.TechnicalAndFriendly), modFTP.msgheader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            ' Only a connection opened by this method is closed and disposed here.
            If boolsetup Then
                If Not IsNothing(TCon) Then
                    If TCon.State = ConnectionState.Open Then TCon.Close()
                    TCon.Dispose() : TCon = Nothing
                End If
            End If
            Rep.Dispose() : Rep = Nothing
            ' The current thread is aborted after cleanup. The local catch only absorbs the
            ' exception at this point, so WindowsPrint must run on a thread whose work ends with
            ' it.
            Try : System.Threading.Thread.CurrentThread.Abort() : Catch ex As System.Threading.ThreadAbortException : ex = Nothing : End Try
            GC.Collect()
        End Try
    End Sub
    Private Sub RepPrintProgress(ByVal sender As Object, ByVal e As DevExpress.XtraPrinting.PrintProgressEventArgs)
        Dim TCon As System.Data.IDbConnection
        Dim trans As System.Data.IDbTransaction
        Try
            Try

                Dim bnextcopy As Boolean
                Dim sBody As New System.Text.StringBuilder
                Dim fsFile As System.IO.FileStream
                Dim sfFile As System.IO.StreamWriter
                Dim objdos As WsPrinting.PrintDos
                If sBody.ToString <> "" Then
                    fsFile = New System.IO.FileStream(Util.AppPath & "\" & TransNo & "(" & System.Threading.Thread.CurrentThread.Name & ").Txt", IO.FileMode.Create)
                    sfFile = New System.IO.StreamWriter(fsFile, System.Text.Encoding.GetEncoding(1252))
                    sfFile.Write(sBody.ToString)
                    sfFile.Close()
                    objdos = New WsPrinting.PrintDos
                    bnextcopy = objdos.GenericPrint(Util.AppPath & "\" & TransNo & "(" & System.Threading.Thread.CurrentThread.Name & ").Txt", PrinterName)
                    Kill(Util.AppPath & "\" & TransNo & "(" & System.Threading.Thread.CurrentThread.Name & ").Txt")
                End If
            Catch Err As Exception
                DevExpress.XtraEditors.XtraMessageBox.Show(Util.FormatErrorMessage(Err, ErrorMsgFormat.TechnicalAndFriendly), "Print Count Updation", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        Catch ex As Exception
            If Not trans Is Nothing Then trans.Rollback() : trans = Nothing
            If Not TCon Is Nothing Then TCon.Close() : TCon = Nothing
            DevExpress.XtraEditors.XtraMessageBox.Show(Util.FormatErrorMessage(ex, ErrorMsgFormat.TechnicalAndFriendly), "Print Count Updation", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    Private Sub RepAfterPrint(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    '5.5.0 RptPrintMaster Added No Need To Connect DB
    Friend Sub SetAllInfoToReport(ByRef Rep As ReportsPrintDesigner, ByRef DsPrint As DataSet, ByVal TCon As System.Data.IDbConnection, Optional ByVal RptPrintMaster As ReportAction = Nothing, Optional ByVal IsDesignMode As Boolean = False)
        ' Fetches the print data and shapes it for the layout: it picks the data source, filters
        ' table 0 by report id, appends the helper tables in a fixed order, binds bands, and then
        ' calls ArrangeDetailTable. Report id checks use the class field Reportid, not the
        ' report's parameters.
        Try
            Dim Section As DetailBand = Rep.Bands.GetBandByType(GetType(DetailBand))

            ' When the caller gives no ReportAction, one is looked up by the report parameters'
            ' reportid and selectmode.
            If IsNothing(RptPrintMaster) Then RptPrintMaster = New ReportAction("reportid=" & Rep.Params.reportid & " and selectmode='" & Replace(Rep.Params.selectmode, "'", "''") & "'", TCon, Nothing, False)
            If IsDesignMode = False Then
                Dim oFreeDesc As String
                oFreeDesc = ""
                If oFreeDesc <> "" Then
                    Dim i As Integer, aOneCol As Array, oSplits As Array
                    oSplits = Split(oFreeDesc, ";")
                    For i = 0 To UBound(oSplits)
                        aOneCol = Split(oSplits(i), "~")
                        If oSplits(i) <> "" Then Rep.Params.Parameters.Add(New MyParameter(aOneCol(0), aOneCol(1)))
                    Next
                End If
            End If
            Dim APrevMonths As New MyParameterCollection
            ' For report 295, non-empty XML text is read into a new dataset and the stored
            ' procedure is not called.
            If Reportid = 295 Then
                If RXml <> ""
                    Dim XMLStr As New System.IO.StringReader(RXml)
                    Dim Tempds As New DataSet
                    Tempds.ReadXml(XMLStr)
                    DsPrint = Tempds
                Else
                    DsPrint = Util.GetDataSet4SP(Rep.Params.StoredProcedureName, Rep.Params.Parameters, TCon, Nothing)
                End If
            Else
                DsPrint = Util.GetDataSet4SP(Rep.Params.StoredProcedureName, Rep.Params.Parameters, TCon, Nothing)
            End If
            ' Rows are walked from the end so that removing one doesn't shift the rows still to be
            ' visited. A row stays only when its bnumber exactly matches an entry: no trimming,
            ' case-sensitive. For "B1,B3" with rows B1, B2, B3, only B2 is removed.
            If Reportid = 277 Then
                SelectedBillArray = Split(SelectedBillPrint, ",")
                Dim i As Integer
                Dim tmprow As DataRow
                Dim Flag As Integer
                For i = DsPrint.Tables(0).Rows.Count - 1 To 0 Step -1
                    Dim j As Integer
                    For j = 0 To SelectedBillArray.Length - 1
                        If DsPrint.Tables(0).Rows(i).Item("bnumber").ToString <> SelectedBillArray(j) Then
                            Flag = 0
                        Else

                            Flag = 1
                            Exit For
                        End If
                    Next

                    If Flag = 0 Then
                        tmprow = DsPrint.Tables(0).Rows(i)
                        DsPrint.Tables(0).Rows.Remove(tmprow)
                    End If


                Next
            End If

            ' Reports 522 and 549 keep table 0 exactly as fetched; every other report gets a
            ' filtered copy.
            If Not (Reportid = 522) And Not (Reportid = 549) Then
                Dim dv1 As DataView
                Dim dt As DataTable
                If Reportid = 32 Then
                    ' The print data for report 32 is a copy of the shared Dswin dataset. The loop
                    ' stops three rows short of the count, so the last two rows are never read.
                    DsPrint = Dswin.Copy
                    RInfo4Cust = New Hashtable
                    RInfo4FA = New Hashtable
                    Dim i As Integer
                    For i = 0 To DsPrint.Tables(0).Rows.Count - 3
                        ' Only rows with Select true count, and a receipt number of "No of
                        ' Cheques" in any case is ignored. A duplicate receipt number makes
                        ' Hashtable.Add throw, which ends setup through the outer catch.
                        If DsPrint.Tables(0).Rows(i).Item("Select") Then
                            If UCase(DsPrint.Tables(0).Rows(i).Item("Receipt Number")) <> UCase("No of Cheques") Then
                                If DsPrint.Tables(0).Rows(i).Item("IsFaLinked") Then
                                    RInfo4FA.Add(DsPrint.Tables(0).Rows(i).Item("Receipt Number"), DsPrint.Tables(0).Rows(i).Item("ReceiptDate"))
                                Else
                                    RInfo4Cust.Add(DsPrint.Tables(0).Rows(i).Item("Receipt Number"), DsPrint.Tables(0).Rows(i).Item("ReceiptDate"))
                                End If
                            End If
                        End If
                    Next
                    ' Option value 0 stamps cheque presented dates here, while the data is
                    ' prepared; this holds for preview as well as print. The steps mirror those in
                    ' WindowsPrint.
                    If Val(Util.GetOptionParameter(4, "Update Cheque Presented Date", True, False, Nothing, Nothing, Nothing)) = 0 Then
                        ThisPrintCntCriteria = "ChequeDate<='" & Format(sprparams1.ActiveSheet.Cells(0, 1).Value, "MM/dd/yy") & "' and CollectingBankCode='" & Val(sprparams1.ActiveSheet.Cells(1, 1).Tag) & "'and TransactionValidity=0 and collectionstatus = 'U' and chequepresenteddate is null"
                        Chqdate = sprparams1.ActiveSheet.Cells(0, 1).Value
                        BankLoc = sprparams1.ActiveSheet.Cells(2, 1).Value

                        For Each key In RInfo4Cust.Keys
                            If Util.GetOptionParameter(9, "Live Statistics Updation In FacPack", False, False, Nothing, Nothing, Nothing) Then
                                Dim ChallanParams As New MyParameterCollection
                                ChallanParams.Add(New MyParameter("@Criteria", "'" & Replace(ThisPrintCntCriteria, "'", "''") & "'"))
                                ChallanParams.Add(New MyParameter("@PrintDate", Chqdate))
                                ChallanParams.Add(New MyParameter("@Source", 1))
                                ChallanParams.Add(New MyParameter("@VoucherNo", key))
                                ChallanParams.Add(New MyParameter("@VoucherDate", RInfo4Cust(key)))
                                Util.ExecuteSP("dsp_FaBankChallanPrintAll", ChallanParams, TCon, trans)
                            End If
                            Util.Update("CCheques", "ChequePresentedDate='" & Util.FormatDateParameter(Chqdate) & "'", TCon, Nothing, " Receiptdate='" & Util.FormatDateParameter(RInfo4Cust(key)) & "' and TransNo='" & Replace(key, "'", "''") & "'", Nothing)
                        Next

                        For Each key In RInfo4FA.Keys
                            If Util.GetOptionParameter(9, "Live Statistics Updation In FacPack", False, False, Nothing, Nothing, Nothing) Then
                                Dim ChallanParams As New MyParameterCollection
                                ChallanParams.Add(New MyParameter("@Criteria", "'" & Replace(ThisPrintCntCriteria, "'", "''") & "'"))
                                ChallanParams.Add(New MyParameter("@PrintDate", Chqdate))
                                ChallanParams.Add(New MyParameter("@Source", 2))
                                ChallanParams.Add(New MyParameter("@VoucherNo", key))
                                ChallanParams.Add(New MyParameter("@VoucherDate", RInfo4FA(key)))
                                Util.ExecuteSP("dsp_FaBankChallanPrintAll", ChallanParams, TCon, trans)
                            End If
                            Util.Update("FAChequeDetail", "ChequePresentedDate='" & Util.FormatDateParameter(Chqdate) & "'", TCon, Nothing, " VoucherId=3 and VoucherDate='" & Util.FormatDateParameter(RInfo4FA(key)) & "' and VoucherNumber=" & key, Nothing)
                        Next
                        bankchallan = New BankChallanPrintInfo(TCon, trans)
                        bankchallan.ChequePresentedDate = Format(Chqdate, "dd/MM/yy")
                        bankchallan.Update()
                    End If

                    ' The second filter assignment replaces the asce filter, so for report 32 only
                    ' the Select=true test applies.
                    dv1 = DsPrint.Tables(0).DefaultView
                    If DsPrint.Tables(0).Columns.Contains("Asce") = True Then
                        dv1.RowFilter = "asce=0"
                    End If
                    If Reportid = 32 Then
                        dv1.RowFilter = "select=true"
                    End If
                    ' ToTable copies the filtered rows. The copy is added after any remaining
                    ' tables, so with several result tables it becomes the last one.
                    dt = dv1.ToTable
                    DsPrint.Tables.Remove(DsPrint.Tables(0))
                Else
                    dv1 = DsPrint.Tables(0).DefaultView
                    If DsPrint.Tables(0).Columns.Contains("Asce") = True Then
                        dv1.RowFilter = "asce=0"
                    End If
                    dt = dv1.ToTable
                    DsPrint.Tables.Remove(DsPrint.Tables(0))
                End If
                DsPrint.Tables.Add(dt)
            End If

            ' Names are assigned before any helper table exists. Each helper then names itself
            ' Count+1, giving for one result "1 Detail Section", "2 OrganizationInfo", "3
            ' MessageInfo", "4 ReportHeaderInfo", "5 MonthInfo", and "6 PrevMonthCaptions" for
            ' reports 296, 31, 44 and 198.
            AssignResultSetNames(DsPrint, Rep.Params.ResultNames)
            AddOrgInfoTable(DsPrint, TCon)
            AddMessageInfoTable(DsPrint, Rep.Params.HeaderMessages, Rep.Params.FooterMessages)
            AddInputParameterInfoTable(DsPrint)
            AddMonthInfoTable(DsPrint)
            If Reportid = 296 Or Reportid = 31 Or Reportid = 44 Or Reportid = 198 Then
                AddPrevMonthCaptions(DsPrint)
            End If
            Rep.DataSource = DsPrint
            Dim Band As Band
            ' A detail report band takes the table its DataMember names. The report's own
            ' DataSource is then cleared, so bands read their tables directly.
            For Each Band In Rep
                If TypeOf Band Is DetailReportBand Then
                    Dim Bb As DetailReportBand = Band
                    Bb.DataSource = DsPrint.Tables(Bb.DataMember)
                    Rep.DataSource = Nothing
                End If
            Next
            ' Sno and GrpSno are added to table 0 after binding. Calling this twice on one dataset
            ' throws, because the columns already exist.
            AddSerialNoColumn(DsPrint)

            ' AllSortCols is Nothing here, so ArrangeDetailTable skips every dummy-sort step and
            ' the free-row sort copy.
            ArrangeDetailTable(Rep, DsPrint, Rep.Params.SectionHeadings, RptPrintMaster, Nothing)
            ' The returned message is discarded on this path.
            ValidateOrgAndSoftwareByInfo(Rep)
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show(Util.FormatErrorMessage(ex, ErrorMsgFormat.TechnicalAndFriendly), modFTP.msgheader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the SectionHeading text column that ArrangeDetailTable writes whenever section headings
    ''' are given. The default 0 is stored as the string "0".
    ''' </summary>
    Friend Sub AddSectionHeadingColumn(ByRef dsprint)
        Try
            Dim DCol As New DataColumn
            DCol.ColumnName = "SectionHeading"
            DCol.DataType = Type.GetType("System.String")
            DCol.DefaultValue = 0
            dsprint.Tables(0).Columns.Add(DCol)

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Friend Sub AddSerialNoColumn(ByRef dsprint)
        Try
            Dim DCol As New DataColumn
            DCol.ColumnName = "Sno"
            DCol.DataType = Type.GetType("System.Int16")
            DCol.DefaultValue = 0

            dsprint.Tables(0).Columns.Add(DCol)

            DCol = New DataColumn
            DCol.ColumnName = "GrpSno"
            DCol.DataType = Type.GetType("System.Int16")
            DCol.DefaultValue = 0

            dsprint.Tables(0).Columns.Add(DCol)

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Only for module 1 when company info printing is on: finds the first controls bound to
    ''' SoftwareBy, OrganizationName and SoftwareFor, checks which are required, and then checks
    ''' each control's bounds. It returns the first message found, or "" when all pass.
    ''' </summary>
    Friend Function ValidateOrgAndSoftwareByInfo(ByVal Rep As ReportsPrintDesigner) As String
        Dim OrgNameCtl As DevExpress.XtraReports.UI.XRControl
        Dim SoftwareByCtl As DevExpress.XtraReports.UI.XRControl
        Dim SoftwareForCtl As DevExpress.XtraReports.UI.XRControl
        Dim RptBand As Band
        Dim errmsg As String
        Try
            errmsg = ""
            If Rep.Params.ModuleID = 1 And Util.PrintCompanyInfo Then
                For Each RptBand In Rep.Bands
                    ' Each column is searched only until it is found, so a control in an earlier
                    ' band wins over later ones.
                    If (SoftwareByCtl Is Nothing) Then SoftwareByCtl = GetDataColumn(RptBand, "SoftwareBy")
                    If (OrgNameCtl Is Nothing) Then OrgNameCtl = GetDataColumn(RptBand, "OrganizationName")
                    If (SoftwareForCtl Is Nothing) Then SoftwareForCtl = GetDataColumn(RptBand, "SoftwareFor")
                Next

                If Mid(Util.LicenseNo, 1, 1) = "P" Then
                    ' With a license number starting with "P", SoftwareBy is also required;
                    ' otherwise either SoftwareFor or OrganizationName is enough.
                    If (SoftwareForCtl Is Nothing And OrgNameCtl Is Nothing) Or SoftwareByCtl Is Nothing = True Then
                        errmsg = "'SoftwareFor' / 'OrganizationName' , 'SoftwareBy' are compulsory fields"
                        Return errmsg
                    End If
                Else
                    If (SoftwareForCtl Is Nothing And OrgNameCtl Is Nothing) Then
                        errmsg = "'SoftwareFor' / 'OrganizationName' is compulsory field"
                        Return errmsg
                    End If
                End If

                ' CheckIsInBound returns "" for a missing control, so an absent optional control
                ' passes this check.
                errmsg = CheckIsInBound(Rep, SoftwareForCtl, 20, 25)
                If errmsg <> "" Then
                    Return errmsg
                End If

                errmsg = CheckIsInBound(Rep, OrgNameCtl, 20, 25)
                If errmsg <> "" Then
                    Return errmsg
                End If

                errmsg = CheckIsInBound(Rep, SoftwareByCtl, 20, 25)
                If errmsg <> "" Then
                    Return errmsg
                End If
            End If

            Return errmsg
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Enlarges the control to at least MinWidth by MinHeight and makes it grow and wrap, even when
    ''' it then reports an error. It returns "&lt;column&gt; : Out Of Bounds" when the control
    ''' crosses the printable width or the usable height. For example, a page height of 1100 with
    ''' margins of 100 and 100 gives 900, so Top 880 with Height 30 (910) is out of bounds.
    ''' </summary>
    Friend Function CheckIsInBound(ByVal Rep As ReportsPrintDesigner, ByVal Ctl As DevExpress.XtraReports.UI.XRControl, ByVal MinHeight As Integer, ByVal MinWidth As Integer) As String
        Dim Band As Band
        Dim TotHeight As Double
        Dim ColName As String
        Try
            If Ctl Is Nothing Then Return ""

            If Ctl.Width < MinWidth Then Ctl.Width = MinWidth
            If Ctl.Height < MinHeight Then Ctl.Height = MinHeight

            Ctl.CanGrow = True
            Ctl.WordWrap = True
            Ctl.CanShrink = False

            ColName = ""
            If Ctl.HasChildren = False Then
                If Ctl.DataBindings.Count > 0 Then
                    ' Only a control without children gets a column prefix; it is taken from its
                    ' first binding's DataMember with the surrounding brackets trimmed.
                    ColName = Ctl.DataBindings(0).DataMember.TrimEnd("]").TrimStart("[") & " : "
                End If
            End If

            ' With no page height set, the usable height is the sum of all band heights.
            If Rep.PageHeight > 0 Then
                TotHeight = Rep.PageHeight - Rep.Margins.Top - Rep.Margins.Bottom
            Else
                For Each Band In Rep
                    TotHeight = TotHeight + Band.Height
                Next
            End If

            If Ctl.Left < 0 Or Ctl.Left + Ctl.Width > Rep.PageWidth - Rep.Margins.Left - Rep.Margins.Right Or Ctl.Top < 0 Or Ctl.Top + Ctl.Height > TotHeight Then
                Return ColName & "Out Of Bounds"
            End If

            Return ""
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Searches each top-level control of the band recursively and returns the first match. It
    ''' returns Nothing when there is no match, or after showing an error.
    ''' </summary>
    Friend Function GetDataColumn(ByVal Band As Band, ByVal sColName As String) As DevExpress.XtraReports.UI.XRControl
        Try
            Dim Item As DevExpress.XtraReports.UI.XRControl
            Dim DataCtl As DevExpress.XtraReports.UI.XRControl = Nothing
            For Each Item In Band.Controls
                DataCtl = FindColumn(Item, sColName)
                If (DataCtl Is Nothing) = False Then
                    Exit For
                End If
            Next
            Return DataCtl
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show(Util.FormatErrorMessage(ex, ErrorMsgFormat.TechnicalAndFriendly), modFTP.msgheader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Function
    ''' <summary>
    ''' Uses the same search as GetDataColumn but reports only whether a match exists; after an
    ''' error it returns the default False.
    ''' </summary>
    Friend Function FindDataColumn(ByVal Band As Band, ByVal sColName As String) As Boolean
        Try
            Dim Item As DevExpress.XtraReports.UI.XRControl
            Dim DataCtl As DevExpress.XtraReports.UI.XRControl = Nothing
            For Each Item In Band.Controls
                DataCtl = FindColumn(Item, sColName)
                If (DataCtl Is Nothing) = False Then
                    Exit For
                End If
            Next
            If DataCtl Is Nothing Then Return False
            Return True
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show(Util.FormatErrorMessage(ex, ErrorMsgFormat.TechnicalAndFriendly), modFTP.msgheader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Function
    ''' <summary>
    ''' A depth-first search. A container is searched only through its children, and its own
    ''' bindings are ignored. A leaf matches when the text of its first binding, with the brackets
    ''' trimmed, equals the name in any letter case.
    ''' </summary>
    Friend Function FindColumn(ByVal Ctl As DevExpress.XtraReports.UI.XRControl, ByVal sColName As String) As DevExpress.XtraReports.UI.XRControl
        Dim Item As DevExpress.XtraReports.UI.XRControl
        Dim XCtl As DevExpress.XtraReports.UI.XRControl
        Try
            If Ctl.HasChildren Then
                For Each Item In Ctl
                    XCtl = FindColumn(Item, sColName)
                    If XCtl Is Nothing = False Then
                        Return XCtl
                    End If
                Next
            ElseIf Ctl.DataBindings.Count > 0 Then
                If UCase(Ctl.DataBindings.Item(0).ToString.TrimEnd("]").TrimStart("[")) = UCase(sColName) Then
                    Return Ctl
                End If
            End If
            Return Nothing
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show(Util.FormatErrorMessage(ex, ErrorMsgFormat.TechnicalAndFriendly), modFTP.msgheader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Function

    ''' <summary>
    ''' Rewrites table 0 in place: removes pre-purchase rows for module 3, aligns sort values, sets
    ''' section headings, and moves or duplicates free-quantity rows. It also inserts a discount
    ''' line after rows whose discount has no column in the layout. Errors end the pass with a
    ''' message and leave the rows processed so far changed.
    ''' </summary>
    Friend Sub ArrangeDetailTable(ByVal Rep As ReportsPrintDesigner, ByRef Ds As Data.DataSet, ByVal SectionHeadings As String, ByVal RptPrintMaster As ReportAction, ByVal AllSortCols() As GroupField)
        Dim DiscColNames As Array
        Dim sFreeQtyCol As String
        Try
            Dim DetailSection As DetailBand = Rep.Bands.GetBandByType(GetType(DetailBand))
            Dim SectionList As New ArrayList
            Dim aSections As Array
            Dim aOneSection() As String
            Dim bRowAdded As Boolean
            Dim FreeRows() As DataRow
            Dim ItemArr() As Object
            Dim DRow As DataRow
            Dim SelRows() As DataRow
            Dim i, k, m, n, o, q As Integer
            Dim sDiscCaption As String

            ' SectionHeadings has the form "code~heading;...", for example "1~Sales;2~Returns". An
            ' entry without "~" fails on the second element and ends the method through the catch.
            aSections = Split(SectionHeadings, ";")
            For i = 0 To UBound(aSections)
                If aSections(i) <> "" Then
                    aOneSection = Split(aSections(i), "~")
                    SectionList.Add(New String() {aOneSection(0), aOneSection(1)})
                End If
            Next

            ' An empty or missing discount caption falls back to "Spl. Disc ", which is followed
            ' by the fixed-format amount.
            If Rep.Params.DiscountCaption Is Nothing OrElse Rep.Params.DiscountCaption = "" Then
                sDiscCaption = "Spl. Disc "
            Else
                sDiscCaption = Rep.Params.DiscountCaption
            End If

            If Rep.Params.ModuleID = 3 Then
                ' Select returns a snapshot array, so removing its rows one by one doesn't disturb
                ' the loop.
                SelRows = Ds.Tables(0).Select("PrePurRow = 1")
                For Each DRow In SelRows
                    Ds.Tables(0).Rows.Remove(DRow)
                Next
            End If

            ' Each free row (FreeTag 1) copies the dummy-sort values of the paid row in its group,
            ' so both sort together. An empty Select result gives UBound -1 and the loop is
            ' skipped.
            If Rep.Params.IsHavingFree AndAlso Not AllSortCols Is Nothing Then
                SelRows = Ds.Tables(0).Select("FreeProductGroupID <> 0 And FreeTag=0")
                If Not SelRows Is Nothing Then
                    For o = 0 To UBound(SelRows)
                        FreeRows = Ds.Tables(0).Select("FreeProductGroupID=" & SelRows(o).Item("FreeProductGroupID") & " And FreeTag=1")
                        If Not FreeRows Is Nothing Then
                            For k = 0 To UBound(FreeRows)
                                For q = 0 To UBound(AllSortCols)
                                    If AllSortCols(q).FieldName.EndsWith("_ForDummySort") Then
                                        FreeRows(k).Item(AllSortCols(q).FieldName) = SelRows(o).Item(Replace(AllSortCols(q).FieldName, "_ForDummySort", ""))
                                    End If
                                Next
                            Next
                        End If
                    Next
                End If
            End If

            ' A manual index is used because rows are inserted and removed during the pass. After
            ' an insertion the index moves on by two, skipping the row just added.
            i = 0
            While i <= Ds.Tables(0).Rows.Count - 1
                bRowAdded = False
                If SectionList.Count > 0 Then
                    ' RecMode 0, which includes empty or non-numeric values through Val, is
                    ' treated as 1. A later section with the same code overwrites an earlier
                    ' heading. For example, with "1~Sales;2~Returns", RecMode 0 becomes 1 and gets
                    ' "Sales".
                    If Val(Ds.Tables(0).Rows(i).Item("RecMode")) = 0 Then
                        Ds.Tables(0).Rows(i).Item("RecMode") = 1
                    End If
                    For m = 0 To SectionList.Count - 1
                        aOneSection = SectionList(m)
                        If Val(aOneSection(0)) = Val(Ds.Tables(0).Rows(i).Item("RecMode")) Then
                            Ds.Tables(0).Rows(i).Item("SectionHeading") = aOneSection(1)
                        End If
                    Next
                End If

                If Not AllSortCols Is Nothing Then
                    For n = 0 To UBound(AllSortCols)
                        ' A dummy-sort column that is still null takes the value of its base
                        ' column, whose name is the same without "_ForDummySort".
                        If AllSortCols(n).FieldName.EndsWith("_ForDummySort") AndAlso IsDBNull(Ds.Tables(0).Rows(i).Item(AllSortCols(n).FieldName)) Then
                            Ds.Tables(0).Rows(i).Item(AllSortCols(n).FieldName) = Ds.Tables(0).Rows(i).Item(Replace(AllSortCols(n).FieldName, "_ForDummySort", ""))
                        End If
                    Next
                End If

                If Rep.Params.IsHavingFree Then
                    If Rep.bFreeColFound Then
                        If Rep.Params.StoredProcedureName.ToUpper = "DSP_PRINT_SALES" Then
                            ' This expects at least one FreeTag 1 row in the same group. If the
                            ' batches differ, the free row's Quantity moves into FreeQty: Quantity
                            ' 5 becomes FreeQty 5, sign text "+5", Quantity 0, and the paid row's
                            ' free values are cleared. If the batches match, the free row is
                            ' removed.
                            If Ds.Tables(0).Rows(i).Item("FreeQty") <> 0 And Ds.Tables(0).Rows(i).Item("SchemeCode") <> 0 And Ds.Tables(0).Rows(i).Item("FreeTag") = 0 Then
                                SelRows = Ds.Tables(0).Select("FreeProductGroupID = " & Ds.Tables(0).Rows(i).Item("FreeProductGroupID") & " And FreeTag=1")
                                If Not SelRows Is Nothing Then
                                    If Ds.Tables(0).Rows(i).Item("BatchCode") <> Ds.Tables(0).Rows(i).Item("FreeBatchCode") Then
                                        SelRows(0).Item("FreeQty") = SelRows(0).Item("Quantity")
                                        SelRows(0).Item("FreeQtyWithSign") = "+" & SelRows(0).Item("Quantity").ToString
                                        SelRows(0).Item("Quantity") = 0
                                        SelRows(0).Item("FreeTag") = 1
                                        Ds.Tables(0).Rows(i).Item("FreeQty") = 0
                                        Ds.Tables(0).Rows(i).Item("FreeQtyWithSign") = DBNull.Value
                                    Else
                                        Ds.Tables(0).Rows.Remove(SelRows(0))
                                    End If
                                End If
                            End If
                        End If
                    ElseIf Rep.Params.StoredProcedureName.ToUpper = "DSP_PRINT_SALES" Then
                        ' With no free column in the layout, a paid row without a scheme but with
                        ' a free quantity is copied, and the copy is marked FreeTag 1 and placed
                        ' right after it.
                        If Ds.Tables(0).Rows(i).Item("FreeTag") = 0 And Ds.Tables(0).Rows(i).Item("SchemeCode") = 0 And Ds.Tables(0).Rows(i).Item("FreeQty") <> 0 Then
                            ItemArr = Ds.Tables(0).Rows(i).ItemArray
                            DRow = Ds.Tables(0).NewRow
                            DRow.ItemArray = ItemArr
                            If sFreeQtyCol <> "" Then
                                DRow.Item(sFreeQtyCol) = Ds.Tables(0).Rows(i).Item("FreeQty")
                            End If
                            DRow.Item("FreeTag") = 1
                            Ds.Tables(0).Rows.InsertAt(DRow, i + 1)
                            bRowAdded = True
                        ElseIf Ds.Tables(0).Rows(i).Item("FreeTag") = 1 Then
                            If sFreeQtyCol <> "" AndAlso Ds.Tables(0).Rows(i).Item("FreeQty") <> 0 Then
                                Ds.Tables(0).Rows(i).Item(sFreeQtyCol) = Ds.Tables(0).Rows(i).Item("FreeQty")
                            End If
                        End If
                    ElseIf Ds.Tables(0).Rows(i).Item("FreeTag") = 0 And Ds.Tables(0).Rows(i).Item("FreeQty") <> 0 Then
                        ItemArr = Ds.Tables(0).Rows(i).ItemArray
                        DRow = Ds.Tables(0).NewRow
                        DRow.ItemArray = ItemArr
                        If sFreeQtyCol <> "" Then
                            DRow.Item(sFreeQtyCol) = Ds.Tables(0).Rows(i).Item("FreeQty")
                        End If
                        DRow.Item("FreeTag") = 1
                        Ds.Tables(0).Rows.InsertAt(DRow, i + 1)
                        bRowAdded = True
                    End If
                End If

                ' Applies only when discounts are on, the layout has no discount column, and the
                ' row's discount is non-null and non-zero. The new row starts empty apart from the
                ' values set below.
                If Rep.Params.IsHavingDiscount AndAlso Not Rep.bDiscColFound AndAlso Not IsDBNull(Ds.Tables(0).Rows(i).Item(Rep.sDiscColName)) AndAlso Ds.Tables(0).Rows(i).Item(Rep.sDiscColName) <> 0 Then
                    ItemArr = Ds.Tables(0).Rows(i).ItemArray
                    DRow = Ds.Tables(0).NewRow
                    If Not DiscColNames Is Nothing Then
                        For m = 0 To UBound(DiscColNames)
                            DRow.Item(DiscColNames(m)) = sDiscCaption & Format(Ds.Tables(0).Rows(i).Item(Rep.sDiscColName), "Fixed")
                        Next
                    End If
                    ' FreeTag is set inside its own Try so a table without that column still gets
                    ' the discount row.
                    Try
                        DRow.Item("FreeTag") = 0
                    Catch ex As Exception
                    End Try
                    If Not AllSortCols Is Nothing Then
                        For q = 0 To UBound(AllSortCols)
                            If AllSortCols(q).FieldName.EndsWith("_ForDummySort") Then
                                DRow.Item(AllSortCols(q).FieldName) = Ds.Tables(0).Rows(i).Item(Replace(AllSortCols(q).FieldName, "_ForDummySort", ""))
                            End If
                        Next
                    End If
                    If SectionList.Count > 0 Then
                        DRow.Item("SectionHeading") = Ds.Tables(0).Rows(i).Item("SectionHeading")
                    End If
                    ' These two columns must exist in table 0; if either is missing, the
                    ' assignment throws and ends the pass.
                    DRow.Item("AdditionalTag_ForDummySort") = 1
                    DRow.Item("AdditionalTag") = 1
                    ' If a free copy was also inserted in this iteration, the discount row goes
                    ' directly after the source row, ahead of the copy, and the step of two lands
                    ' on the copy.
                    Ds.Tables(0).Rows.InsertAt(DRow, i + 1)
                    bRowAdded = True
                End If

                If bRowAdded Then
                    i = i + 2
                Else
                    i = i + 1
                End If
            End While
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show(Util.FormatErrorMessage(ex, ErrorMsgFormat.TechnicalAndFriendly), modFTP.msgheader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces all report parameters with one parameter per entry, keeping each name and value.
    ''' </summary>
    Friend Sub AddReportParams(ByVal Rep As ReportsPrintDesigner, ByVal ParamColl As MyParameterCollection)
        Try
            Rep.Parameters.Clear()
            Dim Param As MyParameter
            Dim RepParam As DevExpress.XtraReports.Parameters.Parameter
            For Each Param In ParamColl
                RepParam = New DevExpress.XtraReports.Parameters.Parameter
                RepParam.Name = Param.ParameterName
                RepParam.Value = Param.parameterValue
                Rep.Parameters.Add(RepParam)
            Next
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Friend Sub CreateXmlWithDefaultNodes(ByRef XmlDoc As MSXML2.IXMLDOMDocument)
        Try
            ' The caller's variable receives a new document whose root element is PrintCustomize.
            XmlDoc = New MSXML2.DOMDocument
            XmlDoc.loadXML("<PrintCustomize>  </PrintCustomize>")
            Dim setting As MSXML2.IXMLDOMElement
            setting = XmlDoc.createElement("Settings")
            setting.setAttribute("", "Wonder")
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Friend Sub AddReportTitleInfoTable(ByRef Ds As DataSet, ByVal TCon As System.Data.IDbConnection)
    End Sub

    ''' <summary>
    ''' With several tables, row i of the last table names table i as a two-digit number plus the
    ''' text of its first column, for example "01 Header". This needs no more rows than tables. With
    ''' one table, names are "1" plus the matching title from the ";"-separated list.
    ''' </summary>
    Friend Sub AssignResultSetNames(ByVal DS As DataSet, ByVal sResultNames As String)
        Try
            Dim arrTitles As Array

            If DS.Tables.Count > 1 Then
                Dim i As Integer
                ' The last table is renamed too when its row count equals the table count.
                For i = 0 To DS.Tables(DS.Tables.Count - 1).Rows.Count - 1
                    DS.Tables(i).TableName = Format(i + 1, "00") + " " + DS.Tables(DS.Tables.Count - 1).Rows(i).Item(0)
                Next
            Else
                arrTitles = Split(sResultNames, ";")
                If DS.Tables.Count > 0 Then
                    Dim i As Integer
                    For i = 0 To DS.Tables.Count - 1
                        DS.Tables(i).TableName = i + 1
                        If UBound(arrTitles) >= i Then
                            DS.Tables(i).TableName = DS.Tables(i).TableName & " " & Trim(arrTitles(i))
                        End If
                    Next
                End If
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Builds a one-row table with HeaderMessage1..n followed by FooterMessage1..m. The value array
    ''' holds both lists: with three of each, headers fill slots 0 to 2 and footers slots 3 to 5.
    ''' Both arrays must be set.
    ''' </summary>
    Friend Sub AddMessageInfoTable(ByRef Ds As Data.DataSet, ByVal HeaderMessages As String(), ByVal FooterMessages As String())
        Try
            Dim DT As New DataTable
            Dim dcol As DataColumn

            Dim i As Integer
            Dim MessageValues(UBound(HeaderMessages) + UBound(FooterMessages) + 1) As String
            For i = LBound(HeaderMessages) To UBound(HeaderMessages)
                dcol = New DataColumn("HeaderMessage" & i + 1, Type.GetType("System.String"))
                DT.Columns.Add(dcol)
                MessageValues(i) = HeaderMessages(i)
            Next

            For i = LBound(FooterMessages) To UBound(FooterMessages)
                dcol = New DataColumn("FooterMessage" & i + 1, Type.GetType("System.String"))
                DT.Columns.Add(dcol)
                MessageValues(UBound(HeaderMessages) + i + 1) = FooterMessages(i)
            Next

            Dim dr As DataRow = DT.NewRow
            dr.ItemArray = MessageValues
            DT.Rows.Add(dr)

            'Add Message  Info TO Ds
            DT.TableName = (Ds.Tables.Count + 1) & " MessageInfo"
            Ds.Tables.Add(DT)
        Catch ex As Exception
            Throw ex
        End Try


    End Sub

    ''' <summary>
    ''' Builds one row of five Date columns, "Last Month1" to "Last Month5", each holding the base
    ''' date moved back 1 to 5 months. Report 198 uses the shared month field; others use the date
    ''' from Util. The values pass through a String array, so they are converted through the current
    ''' culture's date format.
    ''' </summary>
    Friend Sub AddMonthInfoTable(ByRef Ds As Data.DataSet)
        Try
            Dim s(4), sCol(4) As String
            Dim DT As New DataTable
            Dim DCol As DataColumn

            Dim Loop1 As Integer
            For Loop1 = LBound(sCol) To UBound(sCol)
                DCol = New DataColumn("Last Month" & Loop1 + 1, GetType(Date))
                DT.Columns.Add(DCol)
                If Reportid = 198 Then
                    s(Loop1) = GetPreviounMonthName4ss(Loop1 + 1)
                Else
                    s(Loop1) = GetPreviounMonthName(Loop1 + 1)
                End If
            Next
            Dim DR As DataRow = DT.NewRow
            DR.ItemArray = s
            DT.Rows.Add(DR)
            DT.TableName = (Ds.Tables.Count + 1) & " MonthInfo"
            Ds.Tables.Add(DT)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' A default Date counts as unset and falls back to Util's date. Any failure returns the
    ''' default Date silently.
    ''' </summary>
    Private Function GetPreviounMonthName4ss(ByVal monthNum As Integer) As Date
        Try
            If month <> Nothing Then
                Return month.AddMonths(-1 * monthNum)
            Else
                Return Util.GetDate(Nothing, Nothing, "").AddMonths(-1 * monthNum)
            End If
        Catch ex As Exception

        End Try

    End Function
    Private Function GetPreviounMonthName(ByVal monthNum As Integer) As Date
        Try
            Return Util.GetDate(Nothing, Nothing, "").AddMonths(-1 * monthNum)
        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' The row holds WONDERTEXT, then "for " plus the upper-cased organization name, then every
    ''' organization detail. OrganizationName gets detail 0, and OrgAddressLine k gets detail k.
    ''' Four details give six values and three address lines. At least one detail is needed.
    ''' </summary>
    Friend Sub AddOrgInfoTable(ByRef Ds As DataSet, ByVal TCon As System.Data.IDbConnection)
        Try
            Dim ADetails() As String
            Dim DT As New DataTable
            Dim DCol As DataColumn
            ADetails = CalcUtil.GetOrganizationDetails(TCon, Nothing)
            Dim sColArray(UBound(ADetails) + 2) As String
            sColArray(0) = WONDERTEXT
            sColArray(1) = "for " & UCase(ADetails(0))
            ADetails.CopyTo(sColArray, 2)

            DCol = New DataColumn("SoftwareBy", Type.GetType("System.String")) : DT.Columns.Add(DCol)
            DCol = New DataColumn("SoftwareFor", Type.GetType("System.String")) : DT.Columns.Add(DCol)
            DCol = New DataColumn("OrganizationName", Type.GetType("System.String")) : DT.Columns.Add(DCol)

            Dim i As Integer
            For i = 3 To UBound(sColArray)
                DCol = New DataColumn("OrgAddressLine" & i - 2, Type.GetType("System.String"))
                DT.Columns.Add(DCol)
            Next

            Dim DR As DataRow = DT.NewRow
            DR.ItemArray = sColArray
            DT.Rows.Add(DR)

            'Add Organization Custom Info TO Ds
            DT.TableName = (Ds.Tables.Count + 1) & " OrganizationInfo"
            Ds.Tables.Add(DT)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Counts the visible rows across the three grids, then adds a column for each, named by grid
    ''' number and the caption in column 0, with the text of column 1 as its value. The array has
    ''' ACount-1 slots, and the (ACount-1)&lt;&gt;n test stops filling once they are full, so the
    ''' last visible row overall is left out. With 2, 1 and 1 visible rows, the columns are "1-a",
    ''' "1-b" and "2-c". A repeated caption in one grid makes the column add throw.
    ''' </summary>
    Friend Sub AddInputParameterInfoTable(ByRef Ds As DataSet)
        Try
            Dim ACount As Integer = 0
            Dim i As Integer
            If sprparams1.ActiveSheet.Rows.Count > 0 Then
                For i = 0 To sprparams1.ActiveSheet.RowCount - 1
                    If sprparams1.ActiveSheet.Rows(i).Visible Then ACount += 1
                Next
            End If
            If sprparams2.ActiveSheet.Rows.Count > 0 Then
                For i = 0 To sprparams2.ActiveSheet.RowCount - 1
                    If sprparams2.ActiveSheet.Rows(i).Visible Then ACount += 1
                Next
            End If
            If sprparams3.ActiveSheet.Rows.Count > 0 Then
                For i = 0 To sprparams3.ActiveSheet.RowCount - 1
                    If sprparams3.ActiveSheet.Rows(i).Visible Then ACount += 1
                Next
            End If
            Dim ps(ACount - 2) As String
            Dim DT As New DataTable

            Dim DC As DataColumn
            Dim n As Integer = 0
            If sprparams1.ActiveSheet.Rows.Count > 0 Then
                For i = 0 To sprparams1.ActiveSheet.RowCount - 1
                    If sprparams1.ActiveSheet.Rows(i).Visible And (ACount - 1) <> n Then
                        DC = New DataColumn("1-" & sprparams1.ActiveSheet.Cells(i, 0).Text, GetType(String))
                        DT.Columns.Add(DC)
                        ps(n) = sprparams1.ActiveSheet.Cells(i, 1).Text
                        n += 1
                    End If
                Next
            End If
            If sprparams2.ActiveSheet.Rows.Count > 0 Then
                For i = 0 To sprparams2.ActiveSheet.RowCount - 1
                    If sprparams2.ActiveSheet.Rows(i).Visible And (ACount - 1) <> n Then
                        DC = New DataColumn("2-" & sprparams2.ActiveSheet.Cells(i, 0).Text, GetType(String))
                        DT.Columns.Add(DC)
                        ps(n) = sprparams2.ActiveSheet.Cells(i, 1).Text
                        n += 1
                    End If
                Next
            End If
            If sprparams3.ActiveSheet.Rows.Count > 0 Then
                For i = 0 To sprparams3.ActiveSheet.RowCount - 1
                    If sprparams3.ActiveSheet.Rows(i).Visible And (ACount - 1) <> n Then
                        DC = New DataColumn("3-" & sprparams3.ActiveSheet.Cells(i, 0).Text, GetType(String))
                        DT.Columns.Add(DC)
                        ps(n) = sprparams3.ActiveSheet.Cells(i, 1).Text
                        n += 1
                    End If
                Next
            End If

            Dim DR As DataRow = DT.NewRow
            DR.ItemArray = ps
            DT.Rows.Add(DR)

            DT.TableName = (Ds.Tables.Count + 1) & " ReportHeaderInfo"
            Ds.Tables.Add(DT)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Friend Sub AddPrevMonthCaptions(ByRef Ds As DataSet)
        Try

            Dim RomanNumerals As New Hashtable
            RomanNumerals.Add(1, "I") : RomanNumerals.Add(2, "II") : RomanNumerals.Add(3, "III") : RomanNumerals.Add(4, "IV") : RomanNumerals.Add(5, "V")
            RomanNumerals.Add(6, "VI") : RomanNumerals.Add(7, "VII") : RomanNumerals.Add(8, "VIII") : RomanNumerals.Add(9, "IX") : RomanNumerals.Add(10, "X")

            ' An option value of "0" selects fixed labels such as "ILastSalesQty". Any other value
            ' is used as a format string for the shared month minus one to three months, so "MMM"
            ' gives captions like the month name followed by "SalesQty".
            Dim sSSRptMonthFormat As String = Util.GetOptionParameter(4, "SSRptMonthFormat", True, False, Nothing, Nothing, Nothing)
            Dim DT As New DataTable
            Dim DC As DataColumn

            Dim i As Integer
            'PrevColumns
            For i = 1 To 3
                DC = New DataColumn(RomanNumerals.Item(i) & "LastSalesQtyCap", Type.GetType("System.String"))
                DT.Columns.Add(DC)
                DC = New DataColumn(RomanNumerals.Item(i) & "LastSaleValueCap", Type.GetType("System.String"))
                DT.Columns.Add(DC)
                DC = New DataColumn(RomanNumerals.Item(i) & "LastNetValueCap", Type.GetType("System.String"))
                DT.Columns.Add(DC)
                DC = New DataColumn(RomanNumerals.Item(i) & "LastTaxValueCap", Type.GetType("System.String"))
                DT.Columns.Add(DC)
                DC = New DataColumn(RomanNumerals.Item(i) & "LastPurchasevalueCap", Type.GetType("System.String"))
                DT.Columns.Add(DC)
            Next

            Dim sCapArray(14) As String
            ' This reads the shared month field directly. Its default Date value can't be moved
            ' back a month, and the resulting error is rethrown to the caller.
            If sSSRptMonthFormat <> "0" Then
                sCapArray(0) = Format(month.AddMonths(-1), sSSRptMonthFormat.ToString) & "SalesQty"
                sCapArray(1) = Format(month.AddMonths(-1), sSSRptMonthFormat.ToString) & "SalesValue"
                sCapArray(2) = Format(month.AddMonths(-1), sSSRptMonthFormat.ToString) & "NetValue"
                sCapArray(3) = Format(month.AddMonths(-1), sSSRptMonthFormat.ToString) & "TaxValue"
                sCapArray(4) = Format(month.AddMonths(-1), sSSRptMonthFormat.ToString) & "Purchasevalue"

                sCapArray(5) = Format(month.AddMonths(-2), sSSRptMonthFormat.ToString) & "SalesQty"
                sCapArray(6) = Format(month.AddMonths(-2), sSSRptMonthFormat.ToString) & "SalesValue"
                sCapArray(7) = Format(month.AddMonths(-2), sSSRptMonthFormat.ToString) & "NetValue"
                sCapArray(8) = Format(month.AddMonths(-2), sSSRptMonthFormat.ToString) & "TaxValue"
                sCapArray(9) = Format(month.AddMonths(-2), sSSRptMonthFormat.ToString) & "Purchasevalue"


                sCapArray(10) = Format(month.AddMonths(-3), sSSRptMonthFormat.ToString) & "SalesQty"
                sCapArray(11) = Format(month.AddMonths(-3), sSSRptMonthFormat.ToString) & "SalesValue"
                sCapArray(12) = Format(month.AddMonths(-3), sSSRptMonthFormat.ToString) & "NetValue"
                sCapArray(13) = Format(month.AddMonths(-3), sSSRptMonthFormat.ToString) & "TaxValue"
                sCapArray(14) = Format(month.AddMonths(-3), sSSRptMonthFormat.ToString) & "Purchasevalue"

            Else
                sCapArray(0) = "ILastSalesQty"
                sCapArray(1) = "ILastSalesValue"
                sCapArray(2) = "ILastNetValue"
                sCapArray(3) = "ILastTaxValue"
                sCapArray(4) = "ILastPurchasevalue"
                sCapArray(5) = "IILastSalesQty"
                sCapArray(6) = "IILastSalesValue"
                sCapArray(7) = "IILastNetValue"
                sCapArray(8) = "IILastTaxValue"
                sCapArray(9) = "IILastPurchasevalue"
                sCapArray(10) = "IIILastSalesQty"
                sCapArray(11) = "IIILastSalesValue"
                sCapArray(12) = "IIILastNetValue"
                sCapArray(13) = "IIILastTaxValue"
                sCapArray(14) = "IIILastPurchasevalue"

            End If
            Dim DR As DataRow = DT.NewRow
            DR.ItemArray = sCapArray
            DT.Rows.Add(DR)

            DT.TableName = (Ds.Tables.Count + 1) & " PrevMonthCaptions"
            Ds.Tables.Add(DT)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub


End Class
