Imports Fennoren.Win.Dshopaid.WindowsReportDesigner
Imports Fennoren.DShopaid.Data4Sql
Imports FarPoint.Win.Spread
Imports DevExpress.XtraReports.UI

''' <summary>Printing from a saved setting as a report screen calls it, and its report branches.</summary>
Public Class FromSettingsTests
    ''' <summary>
    ''' The FromDate and ToDate the report screens would pass, filled in the constructor and given
    ''' to every print call in a test.
    ''' </summary>
    Private ReadOnly Params As New MyParameterCollection

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts from a freshly loaded
    ''' database with the message list and queued answers cleared.
    ''' </summary>
    Public Sub New()
        Harness.ResetDatabase()
        Params.Add(New MyParameter("FromDate", "2026-01-01"))
        Params.Add(New MyParameter("ToDate", "2026-12-31"))
    End Sub

    ''' <summary>A report screen's parameter sheet: caption/value rows, then its button row.</summary>
    Private Function ParamSheet(ParamArray Rows() As Object) As FpSpread
        ' Built on the UI thread. RowCount is one more than the values, leaving the last row empty
        ' as the button row: ParamSheet() gives one empty row, and two dates give three rows.
        Return Harness.Ui(Function()
                              Dim Spread As New FpSpread
                              Spread.Sheets.Add(New SheetView)
                              Spread.ActiveSheet.ColumnCount = 2
                              Spread.ActiveSheet.RowCount = Rows.Length + 1
                              For I As Integer = 0 To Rows.Length - 1
                                  Spread.ActiveSheet.Cells(I, 0).Text = "Parameter " & I
                                  Spread.ActiveSheet.Cells(I, 1).Value = Rows(I)
                              Next
                              Return Spread
                          End Function)
    End Function

    Private Function PdfsNow() As String()
        ' PDFs are looked for in the PDF folder under HOME; a missing folder gives an empty list,
        ' so a snapshot taken before anything was printed still works.
        Dim Dir As String = IO.Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")
        Return If(IO.Directory.Exists(Dir), IO.Directory.GetFiles(Dir, "*.pdf"), New String() {})
    End Function

    Private Function NewPdfText(ByVal Before As String()) As String
        ' Polls once a second for up to 60 seconds for a PDF absent from the Before snapshot, then
        ' waits one more second before reading it. If none appears it returns an empty string,
        ' which fails the callers' Contains checks.
        For Wait As Integer = 1 To 60
            Threading.Thread.Sleep(1000)
            Dim Made As String = PdfsNow().Except(Before).FirstOrDefault()
            If Made IsNot Nothing Then
                Threading.Thread.Sleep(1000)
                ' With - as the output file, pdftotext writes the text to standard output, which
                ' is read here in full; the quotes keep a path with spaces whole.
                Dim P As Process = Process.Start(New ProcessStartInfo("pdftotext", """" & Made & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
                Return P.StandardOutput.ReadToEnd()
            End If
        Next
        Return ""
    End Function

    <Fact>
    Public Sub PrintFromSettingsPrintsTheReportOnTheNamedPrinter()
        Dim Before As String() = PdfsNow()
        ' ORIGINAL mode prints straight to the printer named PDF with the filter BillNo <= 6; the
        ' first sheet carries the two dates.
        Call New RepPrintUtil().PrintFromSettings(Params, 101, "S", "Standard", WINPRINTMODE.ORIGINAL, "PDF", False, "BillNo <= 6", Nothing, ParamSheet("2026-01-01", "2026-12-31"), ParamSheet(), ParamSheet())
        Dim Text As String = NewPdfText(Before)
        Assert.Contains("Anand Stores", Text)
        Assert.Contains("16282.49", Text)
        Assert.Empty(Harness.Messages)
    End Sub

    <Fact>
    Public Sub PrintingFromThePreviewCountsThePrint()
        Dim Before As String() = PdfsNow()
        Call New RepPrintUtil().PrintFromSettings(Params, 101, "S", "Standard", WINPRINTMODE.PREVIEW, "PDF", True, "BillNo <= 6", Nothing, ParamSheet("2026-01-01", "2026-12-31"), ParamSheet(), ParamSheet())
        Dim Preview As Form = Nothing
        ' Polls every 200 ms, up to 100 times or 20 seconds, for a form whose title starts with
        ' Preview; if none opens, Preview stays Nothing and the Invoke below throws.
        For Wait As Integer = 1 To 100
            Threading.Thread.Sleep(200)
            Preview = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(F) F.Text.StartsWith("Preview"))
            If Preview IsNot Nothing Then Exit For
        Next
        ' Invoke runs the click on the thread that owns the preview; the first tool strip's Print
        ' item sends the pages to the PDF printer.
        Preview.Invoke(Sub() Controls(Of ToolStrip)(Preview)(0).Items.Cast(Of ToolStripItem).First(Function(I) I.Text = "Print").PerformClick())
        Assert.Contains("Anand Stores", NewPdfText(Before))
        Preview.Invoke(Sub() Controls(Of ToolStrip)(Preview)(0).Items.Cast(Of ToolStripItem).First(Function(I) I.Text = "Close").PerformClick())
        Dim Counts As DataTable = Harness.Query("Select BillNo, PrintCount From salesbills Order By BillNo")
        ' The twelve bills in number order: the first six carry one print each and the other six
        ' none, matching the filter BillNo <= 6.
        Assert.Equal({1, 1, 1, 1, 1, 1, 0, 0, 0, 0, 0, 0}, Counts.Rows.Cast(Of DataRow).Select(Function(R) CInt(R("PrintCount"))).ToArray())
    End Sub

    ''' <summary>What WindowsPrint does to fill the report of the given id: SetAllInfoToReport over a bills procedure.</summary>
    Private Function Arrange(ByVal ReportId As Integer, Optional ByVal Xml As String = "", Optional ByVal Bills As String = "", Optional ByVal Sheet As FpSpread = Nothing) As DataSet
        ' Creates dsp_Bills, which returns bnumber, Customer and Amount for bills dated between
        ' the two parameters. It then builds the print utility with the given XML and bill list,
        ' plus a new report whose PrintParams point at that procedure.
        Harness.Query("Create Or Replace Procedure dsp_Bills(FromDate DATETIME, ToDate DATETIME) Select BillNo As bnumber, Customer, Amount From salesbills Where BillDate Between FromDate And ToDate Order By BillNo")
        Dim Printing As New RepPrintUtility(Params, ReportId, "S", "Standard", WINPRINTMODE.ORIGINAL, "PDF", False, "", Nothing, If(Sheet, ParamSheet("2026-01-01", "2026-12-31")), ParamSheet(), ParamSheet(), Xml, Bills)
        Dim Rep As ReportsPrintDesigner = Harness.Ui(Function() New ReportsPrintDesigner)
        Rep.Params = New PrintParams With {.StoredProcedureName = "dsp_Bills", .Parameters = Params, .HeaderMessages = {"", "", ""}, .FooterMessages = {"", "", ""}, .ResultNames = "Detail Section"}
        ' Args holds the report, an empty slot, the connection, a ReportAction for report 101 in
        ' mode S, and False. Reflection copies ByRef results back into the array, so the DataSet
        ' the method fills is read from Args(1).
        Dim Args() As Object = {Rep, Nothing, Util.UserCon, New ReportAction("Reportid=101 And Selectmode='S'", Util.UserCon, Nothing, False), False}
        Harness.Ui(Sub() Harness.Member(Printing, "SetAllInfoToReport", Args))
        Assert.Empty(Harness.Messages)
        Return DirectCast(Args(1), DataSet)
    End Function

    Private Shared Function Column(ByVal Table As DataTable, ByVal Name As String) As String()
        Return Table.Rows.Cast(Of DataRow).Select(Function(R) R(Name).ToString).ToArray()
    End Function

    <Fact>
    Public Sub ConsigneeBillKeepsOnlyTheChosenBills()
        ' Report 277 keeps just bills 1, 3 and 10 from the list, in that order; report 101, given
        ' the same list, still returns all 12 bills.
        Assert.Equal({"1", "3", "10"}, Column(Arrange(277, Bills:="1,3,10").Tables("1 Detail Section"), "bnumber"))
        Assert.Equal(12, Arrange(101, Bills:="1,3,10").Tables("1 Detail Section").Rows.Count)
    End Sub

    <Fact>
    Public Sub Report295TakesItsDataAsXml()
        Dim Xml As String = "<NewDataSet><Table><bnumber>99</bnumber><Customer>From Xml</Customer><Amount>5</Amount></Table></NewDataSet>"
        ' Given XML, report 295 takes its single row from it; without XML, the same report returns
        ' all 12 rows.
        Assert.Equal({"From Xml"}, Column(Arrange(295, Xml).Tables("1 Detail Section"), "Customer"))
        Assert.Equal(12, Arrange(295).Tables("1 Detail Section").Rows.Count)
    End Sub

    <Fact>
    Public Sub Report32RecordsTheChequesPresentedDate()
        ' Two uncollected cheques, R1 and R2, received on 1 and 2 March 2026.
        Harness.Query("Insert Into ccheques (TransNo, Receiptdate, ChequeDate, CollectingBankCode, TransactionValidity, collectionstatus) Values ('R1', '2026-03-01', '2026-03-05', '1', 0, 'U'), ('R2', '2026-03-02', '2026-03-06', '1', 0, 'U')")
        Dim Cheques As New DataSet, Table As DataTable = Cheques.Tables.Add()
        Table.Columns.Add("Select", GetType(Boolean)) : Table.Columns.Add("Receipt Number") : Table.Columns.Add("IsFaLinked", GetType(Boolean)) : Table.Columns.Add("ReceiptDate", GetType(Date))
        ' Of the two cheques only R1 is ticked; the No of Cheques and Total rows are ticked too
        ' but name no cheque.
        Table.Rows.Add(True, "R1", False, #3/1/2026#) : Table.Rows.Add(False, "R2", False, #3/2/2026#)
        Table.Rows.Add(True, "No of Cheques", False, #3/1/2026#) : Table.Rows.Add(True, "Total", False, #3/1/2026#)
        ' Dswin is shared, so the grid of chosen cheques is set on the type before Arrange builds
        ' the utility.
        RepPrintUtility.Dswin = Cheques
        ' Parameter rows: a presented date of 10 March 2026, an empty row whose cell Tag is set to
        ' 1, and the branch.
        Dim Sheet As FpSpread = ParamSheet(#3/10/2026#, Nothing, "Main Branch")
        Sheet.ActiveSheet.Cells(1, 1).Tag = 1
        ' The detail keeps the ticked rows, summary rows included. Only R1 gets the presented
        ' date, and the challan table records it as 10/03/26 in dd/MM/yy.
        Assert.Equal({"R1", "No of Cheques", "Total"}, Column(Arrange(32, Sheet:=Sheet).Tables("1 Detail Section"), "Receipt Number"))
        Assert.Equal({"R1"}, Column(Harness.Query("Select TransNo From ccheques Where ChequePresentedDate = '2026-03-10'"), "TransNo"))
        Assert.Equal({"10/03/26"}, Column(Harness.Query("Select * From bankchallanprintinfo"), "ChequePresentedDate"))
    End Sub

    <Fact>
    Public Sub MonthReportsGetPreviousMonthCaptions()
        ' Report 296 gets a 6 PrevMonthCaptions table whose first cell is ILastSalesQty; report
        ' 101 gets no such table.
        Assert.Equal("ILastSalesQty", Arrange(296).Tables("6 PrevMonthCaptions").Rows(0)(0))
        Assert.False(Arrange(101).Tables.Contains("6 PrevMonthCaptions"))
        ' month is shared. With it set to 15 June 2026, report 198's Last Month1 comes out one
        ' month earlier, 15 May 2026; Finally clears it so no other test sees the date.
        RepPrintUtility.month = #6/15/2026#
        Try
            Assert.Equal(#5/15/2026#, Arrange(198).Tables("5 MonthInfo").Rows(0)("Last Month1"))
        Finally
            RepPrintUtility.month = Nothing
        End Try
    End Sub
End Class
