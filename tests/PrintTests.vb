Imports Fennoren.Win.Dshopaid.WindowsReportDesigner
Imports Fennoren.DShopaid.Data4Sql
Imports FarPoint.Win.Spread
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraReports.UserDesigner

''' <summary>Preview and the rules printing rests on.</summary>
Public Class PrintTests
    Inherits WindowFixture

    ''' <summary>The texts laid out on the report's pages.</summary>
    Public Shared Function Texts(ByVal Rep As XtraReport) As List(Of String)
        ' Flattens the texts of every page in page order, so a text that recurs on several pages
        ' appears once per page.
        Return Rep.PrintingSystem.Pages.SelectMany(AddressOf PageTexts).ToList()
    End Function

    Public Shared Function PageTexts(ByVal P As DevExpress.XtraPrinting.Page) As IEnumerable(Of String)
        ' Items, and each item's Text, are read by reflection by name, whatever the item type; an
        ' item with no Text member makes Member throw MissingMemberException.
        Return DirectCast(Harness.Member(P, "Items"), IEnumerable).Cast(Of Object).Select(Function(Item) CStr(Harness.Member(Item, "Text")))
    End Function

    <Fact>
    Public Sub PreviewShowsTheReportOnItsPaperWithItsData()
        OpenSettings()
        Dim Rep As XtraReport = Preview()
        Dim Shown As List(Of String) = Texts(Rep), Page As DevExpress.XtraPrinting.Page = Rep.PrintingSystem.Pages(0)
        Assert.Contains("Anand Stores", Shown)
        Assert.Contains("Sales Register   between  From Date 01/01/26  To Date 31/12/26", Shown)
        Assert.Contains("Sub Total", Shown)
        Assert.Contains("16282.49", Shown)
        ' 1 / 1 is page one of one: the sample fits on a single page.
        Assert.Contains("1 / 1", Shown)
        ' Page sizes are in hundredths of an inch, so 827 is the 8.27-inch width of A4.
        Assert.Equal(827, Page.Width)
        Assert.Empty(Harness.Messages)
    End Sub

    <Fact>
    Public Sub RollPaperPreviewIsAsHighAsItsRowsAndBands()
        OpenSettings()
        Harness.Ui(Sub() Sheet("spPageSettings").Cells(0, 1).Text = "Custom")
        Run("spPageSettings_Change", Nothing, New ChangeEventArgs(Nothing, 0, 1))
        ' A height of 0 asks for paper as tall as the content, which the rest of the test checks.
        Harness.Ui(Sub() Sheet("spPageSettings").Cells(1, 1).Text = "0")
        Dim Rep As ReportsPrintDesigner = Preview()
        Assert.Empty(Harness.Messages)
        ' The group footer prints once for each of the sample's three areas.
        Dim Bands As Integer = Rep.Bands.Cast(Of Band).Where(Function(B) Not TypeOf B Is DetailBand).Sum(Function(B) B.Height * If(TypeOf B Is GroupFooterBand, 3, 1))
        ' Detail band height times the number of data rows. With the other bands and both margins
        ' added, this must equal the single page's height exactly; a 25-high detail band and 12
        ' rows, for example, would give 300.
        Dim Rows As Integer = Rep.Dsprint.Tables(0).Rows.Count * Rep.Bands.GetBandByType(GetType(DetailBand)).Height
        Dim First As DevExpress.XtraPrinting.Page = Rep.PrintingSystem.Pages.Single()
        Assert.Equal(Rows + Bands + Rep.Margins.Top + Rep.Margins.Bottom, First.Height)
        ' All twelve sample bills, by their dates, every sub total and the grand total on the one page.
        Assert.Equal(12, PageTexts(First).Count(Function(T) Date.TryParseExact(T, "dd/MM/yy", Nothing, Globalization.DateTimeStyles.None, Nothing)))
        Assert.Equal(3, PageTexts(First).Count(Function(T) T = "Sub Total"))
        Assert.Contains("16282.49", PageTexts(First))
    End Sub

    <Fact>
    Public Sub ParametersSubmittedInTheDesignersPreviewFetchTheDataAgain()
        OpenSettings()
        Dim Shown As List(Of String) = Nothing
        ' The outer handler answers the designer. Inside it, the inner handler is registered
        ' before the preview tab opens, so the designer is already a known form and only the new
        ' preview window is handed on.
        Harness.WhenModal(Sub(Designer)
                              Harness.WhenModal(Sub(Preview)
                                                    Dim Dates As List(Of DateTimePicker) = Controls(Of DateTimePicker)(Preview)
                                                    ' The range moves to 1 June through 31 December 2026
                                                    ' and Submit is pressed; the texts are captured
                                                    ' before the preview is closed.
                                                    Dates(0).Value = #6/1/2026# : Dates(1).Value = #12/31/2026#
                                                    Controls(Of Button)(Preview).First(Function(X) X.Text = "Submit").PerformClick()
                                                    Shown = Texts(DirectCast(Designer, XRDesignFormEx).DesignPanel.Report)
                                                    Preview.Close()
                                                End Sub)
                              ' Another report loaded in a designer meanwhile keeps its own parameters.
                              Call New XRDesignPanel().OpenReport(New ReportsPrintDesigner With {.Params = New PrintParams With {.StoredProcedureName = "dsp_Other"}})
                              DirectCast(Designer, XRDesignFormEx).DesignPanel.ExecCommand(ReportCommand.ShowPreviewTab)
                              Designer.Close()
                          End Sub)
        Run("BtnOpenDesign_Click", Nothing, EventArgs.Empty)
        ' The new range brings in Green Valley and leaves out Anand Stores, showing the report was
        ' filled again for the submitted dates.
        Assert.Contains("Green Valley", Shown)
        Assert.DoesNotContain("Anand Stores", Shown)
        Assert.Empty(Harness.Messages)
    End Sub

    <Fact>
    Public Sub RowsAreNumberedAndAmountsWrittenInWords()
        ' A report built in code, with no database: one group on Area and a detail of three labels
        ' bound to Sno, GrpSno and Amount, the last formatted with {0:WORD}.
        Dim Rep As ReportsPrintDesigner = Harness.Ui(Function() New ReportsPrintDesigner)
        Dim Data As New DataSet, Table As DataTable = Data.Tables.Add("1 Detail Section")
        Table.Columns.Add("Area") : Table.Columns.Add("Amount", GetType(Decimal))
        Table.Columns.Add("Sno", GetType(Short)) : Table.Columns.Add("GrpSno", GetType(Short))
        For Each Row As Object() In {New Object() {"East", 100D}, New Object() {"East", 20.5D}, New Object() {"West", 3D}}
            ' Sno and GrpSno start at 0 in every row; the expected texts show the report numbering
            ' them while laying out.
            Table.Rows.Add(Row(0), Row(1), 0, 0)
        Next
        Dim Group As New GroupHeaderBand With {.Height = 30}
        Group.GroupFields.Add(New GroupField With {.FieldName = "Area"})
        Dim Detail As New DetailBand With {.Height = 25}
        For Each Column As String In {"Sno", "GrpSno", "Amount"}
            Dim Label As New XRLabel With {.Width = 200}
            Label.DataBindings.Add("Text", Data, "1 Detail Section." & Column, If(Column = "Amount", "{0:WORD}", ""))
            Detail.Controls.Add(Label)
        Next
        Rep.Bands.Add(Group) : Rep.Bands.Add(Detail)
        Rep.Dsprint = Data : Rep.DataSource = Data
        ' Run twice, so the second document must number from 1 again: East's two rows are group 1
        ' and West's row group 2, with each amount spelt in words, e.g. 20.5 as Twenty and Fifty
        ' Paise Only.
        For Each Pass As Integer In {1, 2}
            Harness.Ui(Sub() Rep.CreateDocument())
            Assert.Equal({"1", "1", "One Hundred Only", "2", "1", "Twenty and Fifty Paise Only", "3", "2", "Three Only"}, Texts(Rep))
        Next
        Assert.Empty(Harness.Messages)
    End Sub
End Class
