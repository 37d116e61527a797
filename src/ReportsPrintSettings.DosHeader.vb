' Builds a DevExpress report's report header and page header bands from per-report layout rows
' stored in the database. The form's Reportid selects the title from reportssettings and the
' option rows from reportoptions, and reportid 0 serves as the default set when a report has none.
' Each option row becomes a full-width cell bound to a column of DsPRINT.Tables(1). Its
' PrintAllPages flag decides whether it goes into the report header table, printed once, or the
' page header table, printed on each page. The page header also gets a row of column captions
' whose order and widths come from DosDs, so DsPRINT, DosDs and Reportid must be filled before the
' method runs.
#Region " Namespaces "
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraEditors
Imports Fennoren.Win.DShopaid.Helper.Util
Imports Fennoren.Win.DShopaid.Helper
Imports Fennoren
#End Region
Partial Public Class ReportsPrintSettings
    Inherits DevExpress.XtraEditors.XtraForm
#Region " Private Methods "
    ''' <summary>
    ''' Fills RHeader with the option rows whose PrintAllPages is 0 and the title row if it is
    ''' flagged 0. PHeader gets the rows flagged 1, the title if it is flagged 1, and a caption row.
    ''' An exception is shown in a message box instead of being passed on, and anything already
    ''' added to a band before the failure stays there.
    ''' </summary>
    Private Sub LoadDosHeader(ByVal PHeader As PageHeaderBand, ByVal RHeader As ReportHeaderBand)
        Dim i, j As Integer
        Dim DsOptionCount As DataSet
        Try
            Dim OptionRowCount As Integer
            Dim trc As XRTable = New XRTable
            Dim trcd As XRTable = New XRTable
            Dim Cell1, Cell2 As XRTableCell
            Dim row1, r1, r2 As XRTableRow
            Dim celll1 As XRTableCell

            Dim CaptionRow As XRTableRow
            Dim pCell1 As XRTableCell

            Dim dsHead As DataSet
            Dim strHead As String
            ' If no settings row exists, strHead stays Nothing, so the title cells show only the
            ' date range text, or nothing.
            dsHead = Fennoren.Win.DShopaid.Helper.Util.GetDataSet4Query("select * from reportssettings where reportid=" & Reportid, Nothing)
            If dsHead.Tables(0).Rows.Count > 0 Then
                strHead = dsHead.Tables(0).Rows(0).Item("ReportTitle")
            End If

            With trc
                trc.BeginInit()
                .Borders = DevExpress.XtraPrinting.BorderSide.Left Or DevExpress.XtraPrinting.BorderSide.Top Or DevExpress.XtraPrinting.BorderSide.Right Or DevExpress.XtraPrinting.BorderSide.Bottom
                .CanGrow = False
            End With
            Dim DsOptionRows As DataSet
            ' Rows come back ordered by Id. Rows 0 to OptionRowCount-1 are read as the TypeId 1
            ' option rows, and row OptionRowCount as the title row. This holds only while the title
            ' row's Id sorts after every option row.
            DsOptionRows = Fennoren.Win.DShopaid.Helper.Util.GetDataSet4Query("select * from reportoptions where reportid=" & Reportid & " and TypeId in (1,4) Order By Id", Nothing)
            DsOptionCount = Fennoren.Win.DShopaid.Helper.Util.GetDataSet4Query("select count(*) as cnt from reportoptions where reportid=" & Reportid & " and TypeId=1", Nothing)
            ' The fallback is chosen only when this report has no TypeId 1 or 4 rows at all. Both
            ' queries are then rerun against reportid 0, so the rows and the count come from the
            ' same set.
            If DsOptionRows.Tables(0).Rows.Count = 0 Then
                DsOptionRows = Fennoren.Win.DShopaid.Helper.Util.GetDataSet4Query("select * from reportoptions where reportid=0 and TypeId in (1,4) Order by Id", Nothing)
                DsOptionCount = Fennoren.Win.DShopaid.Helper.Util.GetDataSet4Query("select count(*) as cnt from reportoptions where reportid=0 and TypeId=1", Nothing)
            End If
            ' This count sets how many option rows are built in both loops. It is also the index
            ' of the title row in DsOptionRows.
            OptionRowCount = DsOptionCount.Tables(0).Rows(0).Item(0)
            For i = 0 To OptionRowCount - 1
                r2 = New XRTableRow
                Cell2 = New XRTableCell
                With Cell2
                    ' Option row i binds to column i+2 of DsPRINT.Tables(1), skipping the first
                    ' two columns. That table needs at least OptionRowCount+2 columns.
                    Cell2.DataBindings.Add("Text", DsPRINT, DsPRINT.Tables(1).ToString & "." & DsPRINT.Tables(1).Columns(i + 2).Caption)
                    .Height = 20
                    .Width = 780
                    .Borders = DevExpress.XtraPrinting.BorderSide.Left Or DevExpress.XtraPrinting.BorderSide.Right
                    ' Alignment codes 0, 1 and 2 map to left, center and right, and non-numeric
                    ' text reads as 0. Any other number leaves the cell's default alignment.
                    If Val(DsOptionRows.Tables(0).Rows(i).Item("Alignment")) = 0 Then
                        .TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleLeft
                    ElseIf Val(DsOptionRows.Tables(0).Rows(i).Item("Alignment")) = 1 Then
                        .TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleCenter
                    ElseIf Val(DsOptionRows.Tables(0).Rows(i).Item("Alignment")) = 2 Then
                        .TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleRight
                    End If
                    ' Style 0 gives a regular font and any other value gives bold, both built from
                    ' the form's own Appearance.Font.
                    If Val(DsOptionRows.Tables(0).Rows(i).Item("Style")) = 0 Then
                        .Font = New System.Drawing.Font(Appearance.Font, FontStyle.Regular)
                    Else
                        .Font = New System.Drawing.Font(Appearance.Font, FontStyle.Bold)
                    End If

                    ' The top border goes on the first row and the bottom border on the last, so
                    ' the stacked rows read as one boxed block. With a single option row the i = 0
                    ' branch wins, so that row gets no bottom border.
                    If i = 0 Then
                        .Borders = DevExpress.XtraPrinting.BorderSide.Left Or DevExpress.XtraPrinting.BorderSide.Top Or DevExpress.XtraPrinting.BorderSide.Right
                    ElseIf i = OptionRowCount - 1 Then
                        .Borders = DevExpress.XtraPrinting.BorderSide.Left Or DevExpress.XtraPrinting.BorderSide.Right Or DevExpress.XtraPrinting.BorderSide.Bottom
                    End If
                    Cell2.CanGrow = False

                End With
                ' A row whose PrintAllPages is neither 0 nor 1 is built but is added to neither
                ' table.
                r2.Cells.Add(Cell2)
                'Add rows from Dset1 (ReportOptions table) to TRC(XRTable)

                If Val(DsOptionRows.Tables(0).Rows(i).Item("PrintAllPages")) = 0 Then trc.Rows.Add(r2)
            Next
            row1 = New XRTableRow
            celll1 = New XRTableCell
            With celll1

                .Height = 20
                .Width = 780
                ' The range is appended to strHead itself, so the page header title further down
                ' carries it too. Both values are tested because And evaluates both sides, and
                ' each date is formatted as dd/MM/yy.
                If IsDate(DsPRINT.Tables(3).Rows(0)(0)) And IsDate(DsPRINT.Tables(3).Rows(0)(1)) Then strHead = strHead & "   between  From Date " & Format(CDate(DsPRINT.Tables(3).Rows(0)(0)), "dd/MM/yy") & "  To Date " & Format(CDate(DsPRINT.Tables(3).Rows(0)(1)), "dd/MM/yy")
                .Text = strHead
                ' The title row uses the same alignment and style codes, read from the row at
                ' index OptionRowCount. If that row is missing, the lookup throws and the catch
                ' block reports it.
                If Val(DsOptionRows.Tables(0).Rows(OptionRowCount).Item("Alignment")) = 0 Then
                    .TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleLeft
                ElseIf Val(DsOptionRows.Tables(0).Rows(OptionRowCount).Item("Alignment")) = 1 Then
                    .TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleCenter
                ElseIf Val(DsOptionRows.Tables(0).Rows(OptionRowCount).Item("Alignment")) = 2 Then
                    .TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleRight
                End If
                If Val(DsOptionRows.Tables(0).Rows(OptionRowCount).Item("Style")) = 0 Then
                    .Font = New System.Drawing.Font(Appearance.Font, FontStyle.Regular)

                Else
                    .Font = New System.Drawing.Font(Appearance.Font, FontStyle.Bold)
                End If
                ' Unlike the option rows, the title cell is boxed on all four sides.
                .Borders = DevExpress.XtraPrinting.BorderSide.All
                celll1.CanGrow = False

            End With
            row1.Cells.Add(celll1)
            If Val(DsOptionRows.Tables(0).Rows(OptionRowCount).Item("PrintAllPages")) = 0 Then trc.Rows.Add(row1)

            ' Every row here is 20 high, so the table and band heights are the row count times 20.
            ' For example, two first-page rows plus the title give 60, and no rows give a
            ' zero-height band.
            trc.Height = trc.Rows.Count * 20
            trc.Width = 780
            trc.EndInit()
            ' The report header band prints once, at the start of the report.
            RHeader.Controls.Add(trc)
            RHeader.Height = trc.Rows.Count * 20

            ' '''''''''''''''''''''''''''''''''''''''''''''PAGE HEADER '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            trcd.BeginInit()
            trcd.Borders = DevExpress.XtraPrinting.BorderSide.Left Or DevExpress.XtraPrinting.BorderSide.Top Or DevExpress.XtraPrinting.BorderSide.Right Or DevExpress.XtraPrinting.BorderSide.Bottom
            trcd.CanGrow = False
            ' This loop mirrors the first one with the same bindings and formatting, but it keeps
            ' only rows whose PrintAllPages is 1.
            For i = 0 To OptionRowCount - 1
                r1 = New XRTableRow
                Cell1 = New XRTableCell
                With Cell1
                    Cell1.DataBindings.Add("Text", DsPRINT, DsPRINT.Tables(1).ToString & "." & DsPRINT.Tables(1).Columns(i + 2).Caption)
                    .Height = 20
                    .Width = 780
                    .Borders = DevExpress.XtraPrinting.BorderSide.Left Or DevExpress.XtraPrinting.BorderSide.Right
                    If Val(DsOptionRows.Tables(0).Rows(i).Item("Alignment")) = 0 Then
                        .TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleLeft
                    ElseIf Val(DsOptionRows.Tables(0).Rows(i).Item("Alignment")) = 1 Then
                        .TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleCenter
                    ElseIf Val(DsOptionRows.Tables(0).Rows(i).Item("Alignment")) = 2 Then
                        .TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleRight
                    End If
                    If Val(DsOptionRows.Tables(0).Rows(i).Item("Style")) = 0 Then
                        .Font = New System.Drawing.Font(Appearance.Font, FontStyle.Regular)
                    Else
                        .Font = New System.Drawing.Font(Appearance.Font, FontStyle.Bold)
                    End If

                    If i = 0 Then
                        .Borders = DevExpress.XtraPrinting.BorderSide.Left Or DevExpress.XtraPrinting.BorderSide.Top Or DevExpress.XtraPrinting.BorderSide.Right
                    ElseIf i = OptionRowCount - 1 Then
                        .Borders = DevExpress.XtraPrinting.BorderSide.Left Or DevExpress.XtraPrinting.BorderSide.Right Or DevExpress.XtraPrinting.BorderSide.Bottom
                    End If
                    Cell1.CanGrow = False

                End With
                r1.Cells.Add(Cell1)
                'Add rows from Dset1 (ReportOptions table) to trcd(XRTable)
                If Val(DsOptionRows.Tables(0).Rows(i).Item("PrintAllPages")) = 1 Then trcd.Rows.Add(r1)
            Next
            row1 = New XRTableRow
            celll1 = New XRTableCell
            With celll1

                .Height = 20
                .Width = 780
                ' strHead already includes any date range appended above.
                .Text = strHead
                If Val(DsOptionRows.Tables(0).Rows(OptionRowCount).Item("Alignment")) = 0 Then
                    .TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleLeft
                ElseIf Val(DsOptionRows.Tables(0).Rows(OptionRowCount).Item("Alignment")) = 1 Then
                    .TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleCenter
                ElseIf Val(DsOptionRows.Tables(0).Rows(OptionRowCount).Item("Alignment")) = 2 Then
                    .TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleRight
                End If
                If Val(DsOptionRows.Tables(0).Rows(OptionRowCount).Item("Style")) = 0 Then
                    .Font = New System.Drawing.Font(Appearance.Font, FontStyle.Regular)

                Else
                    .Font = New System.Drawing.Font(Appearance.Font, FontStyle.Bold)
                End If
                .Borders = DevExpress.XtraPrinting.BorderSide.All
                celll1.CanGrow = False

            End With
            row1.Cells.Add(celll1)
            ' The title goes here only when flagged 1. With 0 it is already in the report header,
            ' and with any other value it appears in neither.
            If Val(DsOptionRows.Tables(0).Rows(OptionRowCount).Item("PrintAllPages")) = 1 Then trcd.Rows.Add(row1)
            CaptionRow = New XRTableRow

            ' Caption cells follow the column order of DosDs.Tables(0), and a DosDs column gets a
            ' cell only when DsPRINT.Tables(0) has a column with the same caption, compared
            ' case-sensitively. Each match adds a cell, so a caption repeated in DsPRINT yields
            ' repeated cells.
            For i = 0 To DosDs.Tables(0).Columns.Count - 1
                For j = 0 To DsPRINT.Tables(0).Columns.Count - 1
                    If String.Compare(DosDs.Tables(0).Columns(i).Caption, DsPRINT.Tables(0).Columns(j).Caption) = 0 Then

                        pCell1 = New XRTableCell
                        pCell1.Text = DsPRINT.Tables(0).Columns(j).Caption
                        pCell1.Height = 40
                        ' Row 0 of DosDs holds one width per column, scaled by 10. A stored 12
                        ' gives a 120-wide cell, and non-numeric text gives width 0.
                        pCell1.Width = Val(DosDs.Tables(0).Rows(0).Item(DosDs.Tables(0).Columns(i).Caption)) * 10

                        pCell1.Font = New System.Drawing.Font(Appearance.Font, FontStyle.Bold)
                        pCell1.CanGrow = False
                        pCell1.TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleCenter
                        pCell1.Font = New System.Drawing.Font(Appearance.Font, FontStyle.Bold)
                        CaptionRow.Cells.Add(pCell1)
                    End If
                Next
            Next
            ' The caption row is always added last, even when no captions matched and it has no
            ' cells.
            trcd.Rows.Add(CaptionRow)
            ' The extra 20 covers the caption row being 40 high instead of 20. For example, one
            ' option row, the title and the caption give 3 * 20 + 20 = 80.
            trcd.Height = trcd.Rows.Count * 20 + 20
            trcd.Width = 780
            trcd.EndInit()
            PHeader.Controls.Add(trcd)
            PHeader.Height = trcd.Rows.Count * 20 + 20
        Catch ex As Exception
            ' The detailed error text is shown with MsgHeader as the caption, and the method then
            ' returns normally.
            XtraMessageBox.Show(Util.FormatErrorMessage(ex, ErrorMsgFormat.Detailed), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub
#End Region
End Class
