Imports Fennoren.Win.Dshopaid.WindowsReportDesigner
Imports Fennoren.DShopaid.Data4Sql
Imports FarPoint.Win.Spread
Imports DevExpress.XtraReports.UI

''' <summary>Jobs 14 and 16: printing from a saved setting as a report screen calls it, and its report branches.</summary>
Public Class FromSettingsTests
    Private ReadOnly Params As New MyParameterCollection

    Public Sub New()
        Harness.ResetDatabase()
        Params.Add(New MyParameter("FromDate", "2026-01-01"))
        Params.Add(New MyParameter("ToDate", "2026-12-31"))
    End Sub

    ''' <summary>A report screen's parameter sheet: caption/value rows, then its button row.</summary>
    Private Function ParamSheet(ParamArray Rows() As Object) As FpSpread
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
        Dim Dir As String = IO.Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")
        Return If(IO.Directory.Exists(Dir), IO.Directory.GetFiles(Dir, "*.pdf"), New String() {})
    End Function

    Private Function NewPdfText(ByVal Before As String()) As String
        For Wait As Integer = 1 To 60
            Threading.Thread.Sleep(1000)
            Dim Made As String = PdfsNow().Except(Before).FirstOrDefault()
            If Made IsNot Nothing Then
                Threading.Thread.Sleep(1000)
                Dim P As Process = Process.Start(New ProcessStartInfo("pdftotext", """" & Made & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
                Return P.StandardOutput.ReadToEnd()
            End If
        Next
        Return ""
    End Function

    <Fact>
    Public Sub PrintFromSettingsPrintsTheReportOnTheNamedPrinter()
        Dim Before As String() = PdfsNow()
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
        For Wait As Integer = 1 To 100
            Threading.Thread.Sleep(200)
            Preview = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(F) F.Text.StartsWith("Preview"))
            If Preview IsNot Nothing Then Exit For
        Next
        Preview.Invoke(Sub() Controls(Of ToolStrip)(Preview)(0).Items.Cast(Of ToolStripItem).First(Function(I) I.Text = "Print").PerformClick())
        Assert.Contains("Anand Stores", NewPdfText(Before))
        Preview.Invoke(Sub() Controls(Of ToolStrip)(Preview)(0).Items.Cast(Of ToolStripItem).First(Function(I) I.Text = "Close").PerformClick())
        Dim Counts As DataTable = Harness.Query("Select BillNo, PrintCount From salesbills Order By BillNo")
        Assert.Equal({1, 1, 1, 1, 1, 1, 0, 0, 0, 0, 0, 0}, Counts.Rows.Cast(Of DataRow).Select(Function(R) CInt(R("PrintCount"))).ToArray())
    End Sub
End Class
