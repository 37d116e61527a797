' Builds the report layout in Rep from the page-settings sheet and, when asked, converts the
' column layout held in DosDs into report bands. SaveSettingsToReport drives the work. It creates
' Rep and its five standard bands if needed and can run the DosDs conversion. It then applies
' paper, orientation and margins. LoadDosDetail and SubTotalGrouping fill bands that
' SaveSettingsToReport has already created, and the conversion calls GetDataSetFromDos before it
' reads isvalidsetting, Tlength and subtotalexists. Each method shows its own exceptions in a
' message box and does not rethrow them.
Imports Fennoren.Win.DShopaid.Helper
Imports wsReport.Designer
Imports System.Data.SqlClient
Imports System.Drawing.Design
Imports System.Drawing.Drawing2D
Imports Fennoren.Win.Shopaid
Imports Fennoren.Win.Shopaid4Sql
Imports System.Drawing.Printing
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraReports.UI
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Partial Public Class ReportsPrintSettings
    Inherits DevExpress.XtraEditors.XtraForm
#Region "Private Members"

#End Region

#Region "Methods"
    ''' <summary>
    ''' Both flags must be True for the conversion to run; with the defaults only the page settings
    ''' are applied. The five band objects are created on every call but are attached only when Rep
    ''' has no bands yet.
    ''' </summary>
    Private Sub SaveSettingsToReport(Optional ByVal IsNewSettingDos As Boolean = False, Optional ByVal IsDosSetting As Boolean = False)

        Dim DT As DevExpress.XtraReports.UI.DetailBand
        Dim PH As DevExpress.XtraReports.UI.PageHeaderBand
        Dim RH As DevExpress.XtraReports.UI.ReportHeaderBand
        Dim PF As DevExpress.XtraReports.UI.PageFooterBand
        Dim RF As DevExpress.XtraReports.UI.ReportFooterBand
        RH = New DevExpress.XtraReports.UI.ReportHeaderBand()
        PH = New DevExpress.XtraReports.UI.PageHeaderBand()
        DT = New DevExpress.XtraReports.UI.DetailBand()
        PF = New DevExpress.XtraReports.UI.PageFooterBand()
        RF = New DevExpress.XtraReports.UI.ReportFooterBand()

        Try

            ' Rep is created once and reused; the watermark keeps its font name and style but is
            ' set to 15 points.
            If Rep Is Nothing Then
                Rep = New ReportsPrintDesigner()
                Rep.Watermark.ForeColor = Color.LightGray
                Rep.Watermark.Font = New Font(Rep.Watermark.Font.Name, 15, Rep.Watermark.Font.Style, GraphicsUnit.Point, CType(0, Byte))

            End If
            ' The data source is reassigned on every call, so the current DsPRINT is used even
            ' when Rep is reused.
            Rep.DataSource = DsPRINT

            ' Bands are added in report-header, page-header, detail, page-footer, report-footer
            ' order, and only when the report is empty, so repeated calls do not add the standard
            ' bands twice.
            If Rep.Bands.Count = 0 Then
                Rep.Bands.Add(RH)
                Rep.Bands.Add(PH)
                Rep.Bands.Add(DT)
                Rep.Bands.Add(PF)
                Rep.Bands.Add(RF)
            End If

            ' The = binds tighter than And, so this reads as IsNewSettingDos And (IsDosSetting =
            ' True).
            If IsNewSettingDos And IsDosSetting = True Then
                Call GetDataSetFromDos()


                If isvalidsetting = True Then
                    ' Tlength is scaled by 10 like the column widths in LoadDosDetail and compared
                    ' with the 780-wide detail table. A value of 79 gives 790 and is refused,
                    ' while 78 gives 780 and passes. Returning here skips the paper, orientation
                    ' and margin steps below.
                    If Me.Tlength * 10 > 780 Then
                        DevExpress.XtraEditors.XtraMessageBox.Show("Width Exceeds the limit (MaxLimit:78)", Me.MsgHeader, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                        Return
                    End If
                    ' The detail band is built before the headers and footers, and grouping runs
                    ' last, so group bands come after the five standard bands.
                    Call LoadDosDetail(DT)
                    Call LoadDosHeader(PH, RH)
                    Call LoadDosFooter(RF, PF)
                    Call SubTotalGrouping(Me.subtotalexists)


                Else
                    DevExpress.XtraEditors.XtraMessageBox.Show("Selected Setting Not Valid To Convert", Me.MsgHeader, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                    Return
                End If

            End If


            Rep.DrawGrid = True
            Rep.SnapToGrid = True

            ' Paper kind, height and width come from column 1 of the sheet; Val yields 0 for blank
            ' or non-numeric text.
            sPaperKind = Me.spPageSettings.ActiveSheet.Cells(ROW_PAPER_KIND, 1).Text
            dHeight = Val(Me.spPageSettings.ActiveSheet.Cells(ROW_PAPER_HEIGHT, 1).Text)
            dWidth = Val(Me.spPageSettings.ActiveSheet.Cells(ROW_PAPER_WIDTH, 1).Text)

            'Load paper sizes from the current printer
            Dim printDoc As New System.Drawing.Printing.PrintDocument

            ' Get the DefaultPageSettings for this document.
            Dim pageSettings As System.Drawing.Printing.PageSettings = printDoc.DefaultPageSettings
            Dim printerSettings As System.Drawing.Printing.PrinterSettings = pageSettings.PrinterSettings

            If sPaperKind = "Custom" Then

                Rep.PaperKind = PaperKind.Custom
                Rep.PrintingSystem.PageSettings.PaperName = "Ws"
                ' Sizes are multiplied by 100, so a width of 8.5 and a height of 11 become 850 by
                ' 1100.
                Rep.PageSize = New Size(Me.dWidth * 100, Me.dHeight * 100)

            Else

                ' A printer paper with a matching name sets PaperKind. With no match, PaperKind
                ' keeps its previous value, while PaperName is set from the sheet either way.
                For Each Paper As System.Drawing.Printing.PaperSize In printerSettings.PaperSizes
                    If Paper.PaperName = sPaperKind Then
                        Rep.PaperName = Paper.PaperName
                        Rep.PaperKind = Paper.Kind

                    End If
                Next
                Rep.PaperName = sPaperKind
            End If


            ' Only an orientation value of 1 selects landscape; any other value, including blank,
            ' gives portrait.
            If (Val(Me.spPageSettings.ActiveSheet.Cells(ROW_PAPER_ORIENTATION, 1).Value) = 1) Then
                Rep.Landscape = True
            Else
                Rep.Landscape = False
            End If

            ' Margins are read from column 3 and scaled by 100, so 0.5 becomes 50.
            Rep.Margins.Left = (Val(Me.spPageSettings.ActiveSheet.Cells(ROW_LEFT_MARGIN, 3).Text) * 100)
            Rep.Margins.Right = (Val(Me.spPageSettings.ActiveSheet.Cells(ROW_RIGHT_MARGIN, 3).Text) * 100)
            Rep.Margins.Top = (Val(Me.spPageSettings.ActiveSheet.Cells(ROW_TOP_MARGIN, 3).Text) * 100)
            Rep.Margins.Bottom = (Val(Me.spPageSettings.ActiveSheet.Cells(ROW_BOTTOM_MARGIN, 3).Text) * 100)
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show(Util.FormatErrorMessage(ex), Me.MsgHeader, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
        End Try

    End Sub


    ''' <summary>
    ''' Adds one group header and footer band pair for each checked row in sprGrp. Any exception
    ''' here is shown.
    ''' </summary>
    Private Sub SubTotalGrouping(ByVal subtotalexists As Boolean)
        Dim GroupBy As String
        Try
            ' Nothing is added when subtotalexists is False.
            If subtotalexists = True Then
                For i As Integer = 0 To Me.sprGrp.ActiveSheet.RowCount - 1
                    ' Column 0 holds the check state, and column 1 supplies the group text passed
                    ' on.
                    If Me.sprGrp.ActiveSheet.Cells(i, 0).Value = True Then
                        GroupBy = Me.sprGrp.ActiveSheet.Cells(i, 1).Text
                        Dim groupHead As New DevExpress.XtraReports.UI.GroupHeaderBand()
                        Dim groupFoot As New DevExpress.XtraReports.UI.GroupFooterBand()
                        ' The pair is attached to Rep before LoadDosGroupHeader fills it, one pair
                        ' per checked row in sheet order.
                        Rep.Bands.Add(groupHead)
                        Rep.Bands.Add(groupFoot)
                        LoadDosGroupHeader(groupHead, groupFoot, GroupBy)
                    End If
                    ' GroupBy is cleared on every row, so an unchecked row never carries the
                    ' previous group text.
                    GroupBy = ""
                Next
            End If

        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show(Util.FormatErrorMessage(ex), Me.MsgHeader, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a single-row table bound to the first table of DsPRINT, with one cell for each DosDs
    ''' column whose caption matches a DsPRINT column caption, in DosDs column order. Row 0 of DosDs
    ''' gives the width and row 1 a format code. With fewer than two rows the lookup throws and the
    ''' error is shown.
    ''' </summary>
    Private Sub LoadDosDetail(ByVal detail As DetailBand)
        Dim j, k As Integer
        Dim repTable As XRTable

        repTable = New XRTable
        Try
            ' The table and row get all four borders, while cells get only left and right, which
            ' draws vertical separators between columns.
            repTable.Borders = BorderSide.Top + BorderSide.Bottom + BorderSide.Left + BorderSide.Right
            repTable.BeginInit()
            repTable.CanGrow = False


            Dim row As New XRTableRow
            Dim cell As XRTableCell

            row.Borders = BorderSide.Top + BorderSide.Bottom + BorderSide.Left + BorderSide.Right

            ' The inner loop adds a cell for every caption match, so duplicate captions in DsPRINT
            ' produce repeated cells.
            For j = 0 To Me.DosDs.Tables(0).Columns.Count - 1
                For k = 0 To Me.DsPRINT.Tables(0).Columns.Count - 1
                    If (String.Compare(Me.DosDs.Tables(0).Columns(j).Caption, Me.DsPRINT.Tables(0).Columns(k).Caption) = 0) Then
                        cell = New XRTableCell
                        cell.Height = 20
                        ' Width is the row-0 value times 10, so 12 gives a 120-wide cell.
                        cell.Width = Val(Me.DosDs.Tables(0).Rows(0).Item(Me.DosDs.Tables(0).Columns(j).Caption)) * 10
                        ' Code 5 binds as a dd/MM/yy date aligned left, and codes 3 and 4 as
                        ' right-aligned numbers with two or three decimals. Any other code binds
                        ' as plain left-aligned text.
                        If (Val(Me.DosDs.Tables(0).Rows(1).Item(Me.DosDs.Tables(0).Columns(j).Caption)) = 5) Then
                            ' DataTable.ToString returns the table name, so the binding member
                            ' takes the form table name, dot, column caption.
                            cell.DataBindings.Add("Text", Me.DsPRINT, Me.DsPRINT.Tables(0).ToString & "." & Me.DsPRINT.Tables(0).Columns(k).Caption, "{0:dd/MM/yy}")
                            cell.TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleLeft
                        ElseIf (Val(Me.DosDs.Tables(0).Rows(1).Item(Me.DosDs.Tables(0).Columns(j).Caption)) = 3) Then
                            cell.DataBindings.Add("Text", Me.DsPRINT, Me.DsPRINT.Tables(0).ToString & "." & Me.DsPRINT.Tables(0).Columns(k).Caption, "{0:0.00}")
                            cell.TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleRight
                        ElseIf (Val(Me.DosDs.Tables(0).Rows(1).Item(Me.DosDs.Tables(0).Columns(j).Caption)) = 4) Then
                            cell.DataBindings.Add("Text", Me.DsPRINT, Me.DsPRINT.Tables(0).ToString & "." & Me.DsPRINT.Tables(0).Columns(k).Caption, "{0:0.000}")
                            cell.TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleRight
                        Else
                            cell.DataBindings.Add("Text", Me.DsPRINT, Me.DsPRINT.Tables(0).ToString & "." & Me.DsPRINT.Tables(0).Columns(k).Caption)
                            cell.TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleLeft
                        End If

                        cell.Borders = BorderSide.Left + BorderSide.Right
                        cell.CanGrow = False
                        row.Cells.Add(cell)
                    End If

                Next
            Next

            repTable.Rows.Add(row)
            repTable.Height = 20
            ' The width is fixed at 780, matching the limit checked in SaveSettingsToReport; cell
            ' widths are not rescaled to fit it.
            repTable.Width = 780
            ' EndInit closes the BeginInit bracket before the table is placed in the band.
            repTable.EndInit()
            detail.Controls.Add(repTable)
            detail.Height = 20

        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show(Util.FormatErrorMessage(ex), Me.MsgHeader, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
        End Try

    End Sub

#End Region

End Class
