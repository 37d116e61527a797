' Builds a report's totals and footer tables from two settings sources. DosDs gives each column's
' width (row 0), format code (row 1) and sum flag (row 2). The reportoptions rows of type 7 give
' alignment, style and where the user name, date and page number print. Both methods walk DosDs
' columns in order and match each one to a DsPRINT column with the same caption, so the two must
' share captions, and the cell order follows DosDs. Summed cells are bound to DsPRINT and total
' over the whole report in the report footer and over each group in the group footer. Errors are
' caught and shown in a message box rather than rethrown.
Imports Fennoren.Win.DShopaid.Helper.Util
Imports DevExpress.XtraReports.UI
Imports Fennoren.Win.ShopaidExceptions
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraEditors
Imports FarPoint.Win
Imports DevExpress.XtraLayout
Imports Fennoren.Helper
Imports DevExpress.XtraEditors.Controls
Imports System.Drawing.Printing
Imports DevExpress.XtraReports.Native
Imports DevExpress.XtraReports
Imports DevExpress.XtraReports.Design


Partial Public Class ReportsPrintSettings
    Inherits DevExpress.XtraEditors.XtraForm

#Region "Report Design"

    ''' <summary>
    ''' Adds a totals table to RFooter when at least one column is summed, and adds a name/date/page
    ''' table to PFooter when it has text to show. The PrintAllPages option decides which footer
    ''' carries the user name and date: 0 puts them once in the report footer, and 1 puts them on
    ''' every page.
    ''' </summary>
    Private Sub LoadDosFooter(ByVal RFooter As ReportFooterBand, ByVal PFooter As PageFooterBand)
        'Report footer
        Try
            Dim Ds As New DataSet
            Dim X, c As Integer
            ' Report-specific options come first, and reportid 0 holds the defaults used when the
            ' report has none of its own. Rows 0 to 2 are later read by position, so fewer than
            ' three rows raises an exception that ends in the Catch with neither footer added.
            Ds = GetDataSet4Query("select * from reportoptions where reportid=" & Reportid & " and Typeid=7 Order by Id", Nothing)
            If Ds.Tables(0).Rows.Count = 0 Then
                Ds = GetDataSet4Query("select * from reportoptions where reportid=0 and Typeid=7 Order by Id", Nothing)
            End If
            Dim DTable As New DevExpress.XtraReports.UI.XRTable
            Dim DTable0 As New DevExpress.XtraReports.UI.XRTable
            Dim GrandTotalLabelSet As Boolean = False
            ' Records whether any column is summed. Without one, the whole report footer table is
            ' left out, including the user name/date row.
            Dim DSum As Boolean = False
            DTable.BeginInit()
            DTable.CanGrow = False

            Dim DTr, DTr0, DTrg As DevExpress.XtraReports.UI.XRTableRow
            Dim DTd As DevExpress.XtraReports.UI.XRTableCell
            Dim Gpage As DevExpress.XtraReports.UI.XRPageInfo
            DTr = New DevExpress.XtraReports.UI.XRTableRow

            ' The outer loop over DosDs fixes the cell order. The match is exact and
            ' case-sensitive, and a DosDs column with no DsPRINT column of the same caption gets
            ' no cell.
            For X = 0 To DosDs.Tables(0).Columns.Count - 1
                For c = 0 To DsPRINT.Tables(0).Columns.Count - 1
                    If String.Compare(DosDs.Tables(0).Columns(X).Caption, DsPRINT.Tables(0).Columns(c).Caption) = 0 Then

                        DTd = New DevExpress.XtraReports.UI.XRTableCell
                        DTd.Height = 20
                        ' The stored width is in characters, at 10 units each, so a stored 12
                        ' gives a cell 120 wide.
                        DTd.Width = Val(DosDs.Tables(0).Rows(0).Item(DosDs.Tables(0).Columns(X).Caption)) * 10

                        ' The "Grand Total" label goes only into the first matched column whose
                        ' format code is not 2, 3 or 4. GrandTotalLabelSet stops it from being
                        ' repeated.
                        If Not GrandTotalLabelSet And Not Val(DosDs.Tables(0).Rows(1).Item(DosDs.Tables(0).Columns(X).Caption)) = 2 And Not Val(DosDs.Tables(0).Rows(1).Item(DosDs.Tables(0).Columns(X).Caption)) = 3 And Not Val(DosDs.Tables(0).Rows(1).Item(DosDs.Tables(0).Columns(X).Caption)) = 4 Then
                            DTd.Text = "Grand Total"
                            DTd.TextAlignment = TextAlignment.MiddleCenter
                            GrandTotalLabelSet = True
                        End If

                        ' A sum flag of 1 sets DSum. Format code 2 then sums with the default
                        ' format, 3 with two decimals and 4 with three; for example, 1.5 and 2.25
                        ' show 3.75 under code 3 and 3.750 under code 4. A flag of 1 with any
                        ' other code still sets DSum but leaves the cell unbound.
                        If Val(DosDs.Tables(0).Rows(2).Item(DosDs.Tables(0).Columns(X).Caption)) = 1 Then
                            DSum = True
                            If Val(DosDs.Tables(0).Rows(1).Item(DosDs.Tables(0).Columns(X).Caption)) = 2 Then
                                DTd.DataBindings.Add("Text", DsPRINT, DsPRINT.Tables(0).ToString & "." & DsPRINT.Tables(0).Columns(c).Caption)
                                DTd.Summary.Func = DevExpress.XtraReports.UI.SummaryFunc.Sum
                                ' SummaryRunning.Report accumulates over every detail row of the
                                ' report, which gives a grand total rather than a per-page or
                                ' per-group one.
                                DTd.Summary.Running = SummaryRunning.Report
                                DTd.TextAlignment = TextAlignment.MiddleRight
                            ElseIf Val(DosDs.Tables(0).Rows(1).Item(DosDs.Tables(0).Columns(X).Caption)) = 3 Then
                                DTd.DataBindings.Add("Text", DsPRINT, DsPRINT.Tables(0).ToString & "." & DsPRINT.Tables(0).Columns(c).Caption)
                                DTd.Summary.Func = DevExpress.XtraReports.UI.SummaryFunc.Sum
                                DTd.Summary.Running = SummaryRunning.Report
                                DTd.Summary.FormatString = "{0:0.00}"
                                DTd.TextAlignment = TextAlignment.MiddleRight
                            ElseIf Val(DosDs.Tables(0).Rows(1).Item(DosDs.Tables(0).Columns(X).Caption)) = 4 Then
                                DTd.DataBindings.Add("Text", DsPRINT, DsPRINT.Tables(0).ToString & "." & DsPRINT.Tables(0).Columns(c).Caption)
                                DTd.Summary.Func = DevExpress.XtraReports.UI.SummaryFunc.Sum
                                DTd.Summary.Running = SummaryRunning.Report
                                DTd.Summary.FormatString = "{0:0.000}"
                                DTd.TextAlignment = TextAlignment.MiddleRight
                            End If
                        End If

                        ' Every total cell is bold with a top border, whether or not it carries a
                        ' sum, so the row reads as one ruled line.
                        DTd.Borders = BorderSide.Top
                        DTd.Font = New System.Drawing.Font(Appearance.Font, System.Drawing.FontStyle.Bold)

                        DTd.CanGrow = False
                        DTr.Cells.Add(DTd)
                    End If
                Next
            Next

            DTable.Rows.Add(DTr)

            DTr0 = New DevExpress.XtraReports.UI.XRTableRow
            Dim DTd0 As DevExpress.XtraReports.UI.XRTableCell

            ' The second row spans the full 780 width and shows the user name, the date, or both,
            ' but only the parts whose PrintAllPages flag is 0.
            DTd0 = New DevExpress.XtraReports.UI.XRTableCell
            DTd0.Height = 20
            DTd0.Width = 780
            DTd0.Text = ""
            ' Option row 1 controls the user name and row 2 the date. Here 0 means once in the
            ' report footer; the page footer checks the same rows for 1.
            If Ds.Tables(0).Rows(1).Item("PrintAllPages") = 0 Then
                DTd0.Text = UserName
            End If
            If Ds.Tables(0).Rows(2).Item("PrintAllPages") = 0 Then
                ' When the name is already present, the dd/MM/yy date is appended after " - ",
                ' giving "name - dd/MM/yy"; otherwise the date stands alone.
                DTd0.Text = IIf(DTd0.Text = "", Format(GetDate(Nothing, Nothing, ""), "dd/MM/yy"), DTd0.Text & " - " & Format(GetDate(Nothing, Nothing, ""), "dd/MM/yy"))
            End If
            ' Alignment 0, 1 and 2 map to left, center and right; any other value keeps the cell's
            ' default alignment.
            If Val(Ds.Tables(0).Rows(0).Item("Alignment")) = 0 Then
                DTd0.TextAlignment = TextAlignment.MiddleLeft
            ElseIf Val(Ds.Tables(0).Rows(0).Item("Alignment")) = 1 Then
                DTd0.TextAlignment = TextAlignment.MiddleCenter
            ElseIf Val(Ds.Tables(0).Rows(0).Item("Alignment")) = 2 Then
                DTd0.TextAlignment = TextAlignment.MiddleRight
            End If
            ' Style 0 gives regular text and every other value gives bold.
            If Val(Ds.Tables(0).Rows(0).Item("Style")) = 0 Then
                DTd0.Font = New System.Drawing.Font(Appearance.Font, System.Drawing.FontStyle.Regular)
            Else
                DTd0.Font = New System.Drawing.Font(Appearance.Font, System.Drawing.FontStyle.Bold)
            End If
            ' The row is added only when it has text, so the table ends up with one or two rows.
            If DTd0.Text <> "" Then

                DTr0.Controls.Add(DTd0)
                DTable.Rows.Add(DTr0)
            End If
            ' Height follows the row count at 20 per row, for example 40 when the name/date row is
            ' present.
            DTable.Height = DTable.Rows.Count * 20
            DTable.Width = 780
            DTable.EndInit()
            If DSum Then
                RFooter.Controls.Add(DTable)
                RFooter.Height = 20
            End If

            'Page Footer
            DTable0.BeginInit()
            DTable0.CanGrow = False
            ' The page footer row splits the 780 width into 650 for the name/date, 100 for the
            ' page label and 30 for the page counter.
            DTrg = New DevExpress.XtraReports.UI.XRTableRow

            Dim DRtd0, DRtd1, DRtd2 As DevExpress.XtraReports.UI.XRTableCell

            DRtd0 = New DevExpress.XtraReports.UI.XRTableCell
            DRtd1 = New DevExpress.XtraReports.UI.XRTableCell
            DRtd2 = New DevExpress.XtraReports.UI.XRTableCell

            Gpage = New DevExpress.XtraReports.UI.XRPageInfo

            Gpage.StartPageNumber = 1
            Gpage.TextAlignment = TextAlignment.MiddleLeft
            ' NumberOfTotal shows the current page together with the total page count, counting
            ' from 1.
            Gpage.PageInfo = PageInfo.NumberOfTotal

            DRtd0.Height = 20
            DRtd0.Width = 650
            DRtd1.Width = 100
            DRtd2.Width = 30
            DRtd0.Text = ""
            ' These are the same option rows as the report footer, but a value of 1 puts the user
            ' name and date on every page.
            If Ds.Tables(0).Rows(1).Item("PrintAllPages") = 1 Then
                DRtd0.Text = UserName
            End If
            If Ds.Tables(0).Rows(2).Item("PrintAllPages") = 1 Then
                DRtd0.Text = IIf(DRtd0.Text = "", Format(GetDate(Nothing, Nothing, ""), "dd/MM/yy"), DRtd0.Text & " - " & Format(GetDate(Nothing, Nothing, ""), "dd/MM/yy"))
            End If

            If Val(Ds.Tables(0).Rows(0).Item("Alignment")) = 0 Then
                DRtd0.TextAlignment = TextAlignment.MiddleLeft
            ElseIf Val(Ds.Tables(0).Rows(0).Item("Alignment")) = 1 Then
                DRtd0.TextAlignment = TextAlignment.MiddleCenter
            ElseIf Val(Ds.Tables(0).Rows(0).Item("Alignment")) = 2 Then
                DRtd0.TextAlignment = TextAlignment.MiddleRight
            End If
            If Val(Ds.Tables(0).Rows(0).Item("Style")) = 0 Then
                DRtd0.Font = New System.Drawing.Font(Appearance.Font, System.Drawing.FontStyle.Regular)
            Else
                DRtd0.Font = New System.Drawing.Font(Appearance.Font, System.Drawing.FontStyle.Bold)
            End If

            ' Row 0's PrintAllPages flag turns on page numbering, placing the label and the
            ' XRPageInfo in the two right-hand cells.
            If Ds.Tables(0).Rows(0).Item("PrintAllPages") = 1 Then
                DRtd1.Text = " Page Number: "
                DRtd1.TextAlignment = TextAlignment.MiddleRight
                DRtd2.Controls.Add(Gpage)
            End If
            If Val(Ds.Tables(0).Rows(0).Item("Alignment")) = 0 Then
                DRtd0.TextAlignment = TextAlignment.MiddleLeft
            ElseIf Val(Ds.Tables(0).Rows(0).Item("Alignment")) = 1 Then
                DRtd0.TextAlignment = TextAlignment.MiddleCenter
            ElseIf Val(Ds.Tables(0).Rows(0).Item("Alignment")) = 2 Then
                DRtd0.TextAlignment = TextAlignment.MiddleRight
            End If
            ' Style applies to all three cells, so the page label and counter match the name/date
            ' text.
            If Val(Ds.Tables(0).Rows(0).Item("Style")) = 0 Then
                DRtd0.Font = New System.Drawing.Font(Appearance.Font, System.Drawing.FontStyle.Regular)
                DRtd1.Font = New System.Drawing.Font(Appearance.Font, System.Drawing.FontStyle.Regular)
                DRtd2.Font = New System.Drawing.Font(Appearance.Font, System.Drawing.FontStyle.Regular)
            Else
                DRtd0.Font = New System.Drawing.Font(Appearance.Font, System.Drawing.FontStyle.Bold)
                DRtd1.Font = New System.Drawing.Font(Appearance.Font, System.Drawing.FontStyle.Bold)
                DRtd2.Font = New System.Drawing.Font(Appearance.Font, System.Drawing.FontStyle.Bold)
            End If

            DRtd0.CanGrow = False
            DTrg.Controls.Add(DRtd0)
            DTrg.Controls.Add(DRtd1)
            DTrg.Controls.Add(DRtd2)

            DTrg.Borders = BorderSide.Top
            DTable0.Rows.Add(DTrg)

            DTable0.Height = DTable0.Rows.Count * 20
            DTable0.Width = 780
            DTable0.EndInit()

            ' The table is added only when there is a name/date or a page label. The counter is
            ' placed only together with the label, so it never appears on its own.
            If Not (DRtd0.Text = "") Or Not (DRtd1.Text = "") Then
                PFooter.Controls.Add(DTable0)
                ' The band is 40 high while the table holds a single 20-high row.
                PFooter.Height = 40
            End If

        Catch ex As Exception
            ' Any failure, including missing option or DosDs rows, is shown and swallowed. The
            ' report then goes on without whichever footers were not yet added.
            XtraMessageBox.Show(FormatErrorMessage(ex, WS_SHOW_IN_MSGBOX), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Sets up grouping on GroupColName and fills grpfooter with per-group subtotals, using the
    ''' same DosDs width, format and sum rows as the report footer.
    ''' </summary>
    Private Sub LoadDosGroupHeader(ByVal grpheader As GroupHeaderBand, ByVal grpfooter As GroupFooterBand, ByVal GroupColName As String)
        Try
            ' With As New in a multiple declaration, each variable gets its own table instance.
            Dim DTable, DTable1 As New DevExpress.XtraReports.UI.XRTable
            Dim X, c As Integer
            DTable.Borders = BorderSide.All
            DTable.BeginInit()
            DTable.CanGrow = False
            Dim DTr As DevExpress.XtraReports.UI.XRTableRow
            DTr = New DevExpress.XtraReports.UI.XRTableRow
            Dim DTd As DevExpress.XtraReports.UI.XRTableCell
            Dim DGroupField As DevExpress.XtraReports.UI.GroupField
            ' Only a DsPRINT column whose caption equals GroupColName becomes a group field; if
            ' none matches, the header gets no group field.
            For c = 0 To DsPRINT.Tables(0).Columns.Count - 1
                If String.Compare(GroupColName, DsPRINT.Tables(0).Columns(c).Caption) = 0 Then
                    DTd = New DevExpress.XtraReports.UI.XRTableCell
                    DGroupField = New DevExpress.XtraReports.UI.GroupField
                    DTd.DataBindings.Add("Text", DsPRINT, DsPRINT.Tables(0).ToString & "." & DsPRINT.Tables(0).Columns(c).Caption, "{0:dd/MM/yy}")
                    DGroupField.FieldName = DsPRINT.Tables(0).Columns(c).Caption
                    ' The ascending sort on the group field orders the data so rows with the same
                    ' value fall into one group, which the group footer then totals.
                    DGroupField.SortOrder = XRColumnSortOrder.Ascending
                    grpheader.GroupFields.Add(DGroupField)

                    DTd.CanGrow = False
                    DTr.Cells.Add(DTd)
                End If
            Next
            DTable.Rows.Add(DTr)
            DTable.EndInit()

            ' A zero-height header takes no space in the printout, while grouping still comes from
            ' the GroupFields added above.
            grpheader.Height = 0
            'Group Footer
            DTable1.BeginInit()
            DTable1.Borders = BorderSide.All
            DTable1.CanGrow = False

            Dim DTr0 As DevExpress.XtraReports.UI.XRTableRow
            DTr0 = New DevExpress.XtraReports.UI.XRTableRow

            Dim DTd0 As DevExpress.XtraReports.UI.XRTableCell

            ' Caption matching and column order are the same as in the report footer, so subtotal
            ' cells get the same order and widths as the grand-total cells.
            For X = 0 To DosDs.Tables(0).Columns.Count - 1
                For c = 0 To DsPRINT.Tables(0).Columns.Count - 1
                    If String.Compare(DosDs.Tables(0).Columns(X).Caption, DsPRINT.Tables(0).Columns(c).Caption) = 0 Then

                        DTd0 = New DevExpress.XtraReports.UI.XRTableCell
                        DTd0.Height = 20
                        DTd0.Width = Val(DosDs.Tables(0).Rows(0).Item(DosDs.Tables(0).Columns(X).Caption)) * 10
                        ' The "Sub Total" label goes into the grouping column itself, unlike the
                        ' report footer, which uses the first column whose format code is not 2, 3
                        ' or 4.
                        If String.Compare(GroupColName, DsPRINT.Tables(0).Columns(c).Caption) = 0 Then
                            DTd0.Text = "Sub Total"
                            DTd0.TextAlignment = TextAlignment.MiddleCenter
                        End If
                        ' The sum flag and format codes 2, 3 and 4 are read as in the report
                        ' footer, with matching default, two-decimal and three-decimal formats.
                        If Val(DosDs.Tables(0).Rows(2).Item(DosDs.Tables(0).Columns(X).Caption)) = 1 Then
                            If Val(DosDs.Tables(0).Rows(1).Item(DosDs.Tables(0).Columns(X).Caption)) = 2 Then
                                DTd0.DataBindings.Add("Text", DsPRINT, DsPRINT.Tables(0).ToString & "." & DsPRINT.Tables(0).Columns(c).Caption)
                                DTd0.Summary.Func = DevExpress.XtraReports.UI.SummaryFunc.Sum
                                ' SummaryRunning.Group restarts the sum for each group, so each
                                ' footer shows only its own group's total.
                                DTd0.Summary.Running = SummaryRunning.Group
                                DTd0.TextAlignment = TextAlignment.MiddleRight
                            ElseIf Val(DosDs.Tables(0).Rows(1).Item(DosDs.Tables(0).Columns(X).Caption)) = 3 Then
                                DTd0.DataBindings.Add("Text", DsPRINT, DsPRINT.Tables(0).ToString & "." & DsPRINT.Tables(0).Columns(c).Caption)
                                DTd0.Summary.Func = DevExpress.XtraReports.UI.SummaryFunc.Sum
                                DTd0.Summary.Running = SummaryRunning.Group
                                DTd0.Summary.FormatString = "{0:0.00}"
                                DTd0.TextAlignment = TextAlignment.MiddleRight
                            ElseIf Val(DosDs.Tables(0).Rows(1).Item(DosDs.Tables(0).Columns(X).Caption)) = 4 Then
                                DTd0.DataBindings.Add("Text", DsPRINT, DsPRINT.Tables(0).ToString & "." & DsPRINT.Tables(0).Columns(c).Caption)
                                DTd0.Summary.Func = DevExpress.XtraReports.UI.SummaryFunc.Sum
                                DTd0.Summary.Running = SummaryRunning.Group
                                DTd0.Summary.FormatString = "{0:0.000}"
                                DTd0.TextAlignment = TextAlignment.MiddleRight
                            End If
                        End If

                        DTd0.Borders = BorderSide.Left Or BorderSide.Right
                        ' Bold underline sets subtotals apart from detail rows; the cell keeps
                        ' only side borders inside the fully bordered table.
                        DTd0.Font = New System.Drawing.Font(Appearance.Font, System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline)

                        DTd0.CanGrow = False
                        DTr0.Cells.Add(DTd0)
                    End If
                Next
            Next
            ' The table has a single row, so its height is fixed at 20 and the footer band is
            ' sized to match.
            DTable1.Rows.Add(DTr0)
            DTable1.Height = 20
            DTable1.Width = 780
            DTable1.EndInit()
            grpfooter.Controls.Add(DTable1)
            grpfooter.Height = 20
        Catch ex As Exception
            ' Errors are reported and swallowed as in LoadDosFooter, and group fields added before
            ' the failure stay in place.
            XtraMessageBox.Show(FormatErrorMessage(ex, WS_SHOW_IN_MSGBOX), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
#End Region
End Class
