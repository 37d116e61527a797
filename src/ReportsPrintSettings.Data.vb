' Loads the data behind a report print-settings form. It reads the reportaction row for the module
' picked in SpModule, runs that action's stored procedure into DsPRINT, and adds organisation,
' message, parameter and month tables to the result. A second path reads a fixed-width ("Dos")
' column layout from reportprintinfo, falling back to reportprintinfocustomized, and fills the
' setting combo and the group grid. InitializeAll resets page settings and messages, then calls
' LoadDetailSection, which must assign rptaction before GetDataSet reads its ProcName. Each
' routine catches its own errors and shows them in a message box instead of passing them on.
Imports Fennoren.Win.DShopaid.Helper
Imports Fennoren.DShopaid
Imports Fennoren.Win.ShopaidExceptions
Imports DevExpress.XtraEditors
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports DevExpress.XtraPrinting
Imports Fennoren.Win.DShopaid
Partial Public Class ReportsPrintSettings
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Val turns a missing or non-numeric Tag into 0, so the query then matches no rows. When no
    ''' reportaction row matches, the method returns early and leaves rptaction and DsPRINT as they
    ''' were.
    ''' </summary>
    Private Sub LoadDetailSection()
        Try
            Dim Rid As Integer = Val(SpModule.ActiveSheet.Cells(ROW_MODULE, COL_MODULE).Tag)
            ' Single quotes in selectmode are doubled so that they stay inside the SQL string
            ' literal.
            Dim sqlstr As String = "Select * From reportaction Where Reportid = " & Rid & " and selectmode='" & Replace(selectmode, "'", "''") & "'"
            Dim ds As DataSet = Fennoren.Win.DShopaid.Helper.Util.GetDataSet4Query(sqlstr, Util.UserCon, Nothing)
            If ds.Tables(0).Rows.Count = 0 Then Exit Sub
            ' ToString gives an empty string for DBNull, so a null SummaryRowsVisible counts as no
            ' subtotals.
            subtotalexists = IIf(ds.Tables(0).Rows(0).Item("SummaryRowsVisible").ToString <> "", True, False)
            rptaction = New Fennoren.DShopaid.Data4Sql.ReportAction("Reportid = " & Rid & " and selectmode='" & Replace(selectmode, "'", "''") & "'", Util.UserCon, Nothing, False)
            ' GetDataSet reads the rptaction just built above, so this call must come after that
            ' assignment.
            GetDataSet()
        Catch ex As Exception
            XtraMessageBox.Show(Util.FormatErrorMessage(ex, ErrorMsgFormat.Long), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Builds DsPRINT from the stored procedure named by rptaction. If rptaction is Nothing,
    ''' reading ProcName throws, and the exception is caught and shown.
    ''' </summary>
    Private Sub GetDataSet()
        Try
            'get result sets

            sProcedureName = rptaction.ProcName

            sResultNames = "Detail Section"

            'Notes:
            'From each stored procedure, values of input parameters are retrieved (which then can not be
            'changed by the user in the repoort designer) and values of input/output parameters are
            'retrieved which are set the default values (owner can change these in the report designer
            'if not to changel, parenth condition object validation is done

            DefaultParams = New MyParameterCollection
            ' ReportParams is reused when it is set; otherwise an empty collection stands in for
            ' it.
            InputParams = If(ReportParams, New MyParameterCollection)
            AllParams = New MyParameterCollection

            ' With no procedure name the parameter collections are still reset, but DsPRINT keeps
            ' its previous contents.
            If sProcedureName = "" Then Exit Sub

            DsPRINT = New DataSet
            ' For module tag 198, the @Date parameter is set to DBNull before the call.
            ' ReportParams is the same collection passed below, so the change reaches the
            ' procedure.
            If SpModule.ActiveSheet.Cells(ROW_MODULE, COL_MODULE).Tag = 198 AndAlso Not ReportParams Is Nothing Then

                Dim par As MyParameter
                For Each par In ReportParams
                    If par.ParameterName = "@Date" Then par.parameterValue = DBNull.Value
                Next
            End If
            DsPRINT = Util.GetDataSet4SP(sProcedureName, ReportParams, Util.UserCon, Nothing)
            DsPRINT.DataSetName = "Report Details"
            ' Result tables are named from sResultNames before the extra information tables are
            ' appended.
            RepUtility.AssignResultSetNames(DsPRINT, sResultNames)
            RepUtility.AddOrgInfoTable(DsPRINT, Util.UserCon)
            'add a numeric group (group heading br) column to each resultset and assign the sequence no as its value
            RepUtility.AddSectionHeadingColumn(DsPRINT)
            'add a serial no column to each resultset and assign serial no values from 1
            RepUtility.AddSerialNoColumn(DsPRINT)
            ' Each array gets one element per grid row. For example, 3 header rows give indices 0
            ' to 2, and 0 rows give an empty array.
            Dim strHeader(SpHeaderMessage.ActiveSheet.RowCount - 1) As String, strFooter(SpFooterMessage.ActiveSheet.RowCount - 1) As String
            RepUtility.AddMessageInfoTable(DsPRINT, strHeader, strFooter)
            RepUtility.AddInputParameterInfoTable(DsPRINT)
            RepUtility.AddMonthInfoTable(DsPRINT)
            ' CAN CHANGED
            If Reportid = 296 Or Reportid = 31 Or Reportid = 44 Or Reportid = 198 Then
                ' Previous-month captions are added only for report ids 296, 31, 44 and 198. The
                ' check uses Reportid, not the module tag used above.
                RepUtility.AddPrevMonthCaptions(DsPRINT)
            End If

        Catch ex As Exception
            XtraMessageBox.Show(Util.FormatErrorMessage(ex, ErrorMsgFormat.Long), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Turns a stored fixed-width layout into a one-table DataSet (DosDs) and sets isvalidsetting
    ''' to True or False. Tlength is reset first so that it holds only this layout's total column
    ''' width.
    ''' </summary>
    Private Sub GetDataSetFromDos()
        Tlength = 0
        Try
            ' The setting name is the text shown in the combo cell filled by LoadSettingsFromDos.
            Dim PrintName As String = sprImportDos.ActiveSheet.Cells(0, 1).Text
            rptaction = New Fennoren.DShopaid.Data4Sql.ReportAction("Reportid = " & Reportid & " and selectmode='" & Replace(selectmode, "'", "''") & "'", Util.UserCon, Nothing, False)
            Dim ds As DataSet
            ds = Util.GetDataSet4Query("select distinct reportheadername,printcolumnname,columnlength,columndatatype,PrintLastTotal,GroupedColumn from reportprintinfo where reportid=" & _
            Reportid & " and Printid=" & rptaction.PrintId & " and PrintName='" & Replace(PrintName, "'", "''") & "'", Nothing)
            ' The customized table is consulted only when the standard table has no matching row.
            If ds.Tables(0).Rows.Count = 0 Then
                ds = Util.GetDataSet4Query("select distinct reportheadername,printcolumnname,columnlength,columndatatype,PrintLastTotal,GroupedColumn from reportprintinfocustomized where reportid=" & _
              Reportid & " and Printid=" & rptaction.PrintId & " and PrintName='" & Replace(PrintName, "'", "''") & "'", Nothing)
            End If

            If ds.Tables(0).Rows.Count > 0 Then
                ' Only the first row is used. Each field is a pipe-separated list with one entry
                ' per column, in the same order in every field.
                Dim header As Array = Split(ds.Tables(0).Rows(0).Item("reportheadername"), "|")
                Dim colLen As Array = Split(ds.Tables(0).Rows(0).Item("columnlength"), "|")
                Dim DataTypes As Array = Split(ds.Tables(0).Rows(0).Item("columndatatype"), "|")
                Dim PrintLastTotal As Array = Split(ds.Tables(0).Rows(0).Item("PrintLastTotal"), "|")
                Dim GroupedColumns As Array = Split(ds.Tables(0).Rows(0).Item("GroupedColumn"), "|")


                Dim n As Integer = UBound(header)
                ' All five lists must have the same number of entries. For example,
                ' "Name|Qty|Rate" with "20|0|10" gives 2 as every upper bound. Any mismatch marks
                ' the setting invalid.
                If n = UBound(colLen) And n = UBound(DataTypes) And n = UBound(PrintLastTotal) And n = UBound(GroupedColumns) Then
                    Dim DataCol As DataColumn
                    Dim DosDt As New DataTable
                    Dim dRow As DataRow
                    Dim i As Integer
                    ' Four fixed rows hold, per column, its length (row 0), data type (row 1),
                    ' last-total flag (row 2) and grouped flag (row 3).
                    For i = 0 To 3
                        dRow = DosDt.NewRow
                        DosDt.Rows.Add(dRow)
                    Next
                    For i = 0 To UBound(header)
                        ' Columns with a length of zero or less are skipped and add nothing to
                        ' Tlength. With lengths 20|0|10, only Name and Rate are created and
                        ' Tlength becomes 30.
                        If colLen(i) > 0 Then
                            Tlength = Tlength + colLen(i)
                            ' Every column is typed String, so the length and flag values are
                            ' stored as text. A repeated header name makes Columns.Add throw,
                            ' which ends up in the catch below.
                            DataCol = New DataColumn(header(i), System.Type.GetType("System.String"))
                            DosDt.Columns.Add(DataCol)
                            DosDt.Rows(0).Item(header(i)) = colLen(i)
                            DosDt.Rows(1).Item(header(i)) = DataTypes(i)
                            DosDt.Rows(2).Item(header(i)) = PrintLastTotal(i)

                            DosDt.Rows(3).Item(header(i)) = GroupedColumns(i)


                        End If
                    Next
                    DosDt.TableName = "6 Detail Section(Dos)"
                    DosDs = New DataSet
                    DosDs.Tables.Add(DosDt)
                    isvalidsetting = True
                Else
                    isvalidsetting = False
                End If
            Else
                isvalidsetting = False
            End If
        Catch ex As Exception
            ' Any failure while reading or building the layout marks the setting invalid.
            isvalidsetting = False
            XtraMessageBox.Show(Util.FormatErrorMessage(ex, ErrorMsgFormat.Long), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Fills the setting combo with every layout name stored for this report and print id. When
    ''' SummaryRowsVisible is set, it also lists the grouped columns of the first layout as
    ''' checkboxes in sprGrp.
    ''' </summary>
    Private Sub LoadSettingsFromDos()
        Try
            Dim sqlstr As String = ""
            Dim ss As String = ""
            Dim i As Integer
            rptaction = New Fennoren.DShopaid.Data4Sql.ReportAction("Reportid = " & Reportid & " and selectmode='" & Replace(selectmode, "'", "''") & "'", Util.UserCon, Nothing, False)
            ' A Nothing SummaryRowsVisible is treated as an empty string.
            If Not rptaction.SummaryRowsVisible Is Nothing Then ss = rptaction.SummaryRowsVisible
            subtotalexists = IIf(ss <> "", True, False)
            sqlstr = "select Reportid,PrintName,Printid from reportprintinfo where reportid=" & Reportid & " and Printid=" & rptaction.PrintId
            ' UNION drops rows that are identical in both tables, so a layout present in both
            ' appears once.
            sqlstr = sqlstr + " union select Reportid,PrintName,Printid from reportprintinfocustomized where reportid=" & Reportid & " and Printid=" & rptaction.PrintId
            Dim ds As DataSet
            ds = Util.GetDataSet4Query(sqlstr, Nothing)
            If ds.Tables(0).Rows.Count > 0 Then
                Dim strSettingName(ds.Tables(0).Rows.Count - 1) As String
                Dim strSettingItemData(ds.Tables(0).Rows.Count - 1) As String
                For i = 0 To ds.Tables(0).Rows.Count - 1
                    strSettingName(i) = ds.Tables(0).Rows(i)("PrintName")
                    ' Item data is the row index. Because EditorValue is ItemData, the cell's
                    ' value is that index, and setting it to 0 selects the first name.
                    strSettingItemData(i) = i
                Next
                Dim ComboCelltype1 As New FarPoint.Win.Spread.CellType.ComboBoxCellType
                ComboCelltype1.Items = strSettingName
                ComboCelltype1.ItemData = strSettingItemData
                ComboCelltype1.Editable = False
                ComboCelltype1.AutoSearch = FarPoint.Win.AutoSearch.MultipleCharacter
                ComboCelltype1.EditorValue = FarPoint.Win.Spread.CellType.EditorValue.ItemData
                sprImportDos.ActiveSheet.Cells(0, 1).CellType = ComboCelltype1
                sprImportDos.ActiveSheet.Cells(0, 1).Value = 0
            Else
                ' When no layouts exist the grid is hidden and the method returns, so the group
                ' grid's visibility is left unchanged.
                XtraMessageBox.Show("Dos Settings Not Found", MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
                sprImportDos.Visible = False
                Exit Sub
            End If
            If subtotalexists Then
                sqlstr = "select Reportid,PrintName,reportheadername,GroupedColumn,Printid from reportprintinfo where reportid=" & Reportid & " and Printid=" & _
                rptaction.PrintId & " and PrintName='" & Replace(sprImportDos.ActiveSheet.Cells(0, 1).Text, "'", "''") & "'"
                sqlstr = sqlstr + " union select Reportid,PrintName,reportheadername,GroupedColumn,Printid from reportprintinfocustomized where reportid=" & Reportid & " and Printid=" & _
            rptaction.PrintId & " and PrintName='" & Replace(sprImportDos.ActiveSheet.Cells(0, 1).Text, "'", "''") & "'"

                Dim ds1 As DataSet
                ds1 = Util.GetDataSet4Query(sqlstr, Nothing)
                sprGrp.ActiveSheet.RowCount = 0
                ' Exactly one matching row is required. Two differing rows for the same name, or
                ' none, leave the group grid empty.
                If ds1.Tables(0).Rows.Count = 1 Then
                    Dim strcol() As String
                    strcol = Split(ds1.Tables(0).Rows(0).Item("reportheadername"), "|")
                    Dim strGroupcol() As String
                    If Not IsDBNull(ds1.Tables(0).Rows(0).Item("GroupedColumn")) Then
                        strGroupcol = Split(ds1.Tables(0).Rows(0).Item("GroupedColumn"), "|")
                    End If
                    ' A grid row is added for each header whose flag at the same position is "1".
                    ' Headers "Name|Qty|Rate" with flags "1|0|1" give rows Name and Rate.
                    ' Positions past the end of the flag list are skipped, and a null
                    ' GroupedColumn adds no rows.
                    For i = 0 To UBound(strcol)
                        If strGroupcol IsNot Nothing Then
                            If i <= UBound(strGroupcol) Then
                                ' A failure on one header is ignored so the remaining headers are
                                ' still checked.
                                Try
                                    If strGroupcol(i) = "1" Then
                                        sprGrp.ActiveSheet.RowCount = sprGrp.ActiveSheet.RowCount + 1
                                        sprGrp.ActiveSheet.Cells(sprGrp.ActiveSheet.RowCount - 1, 0).Value = False
                                        sprGrp.ActiveSheet.Cells(sprGrp.ActiveSheet.RowCount - 1, 1).Value = strcol(i)
                                    End If
                                Catch ex As Exception
                                End Try
                            End If
                        End If
                    Next
                    chkcell = New FarPoint.Win.Spread.CellType.CheckBoxCellType
                    sprGrp.ActiveSheet.Columns(0).CellType = chkcell
                    ' The name column is locked and cannot take focus, leaving only the checkbox
                    ' column editable.
                    sprGrp.ActiveSheet.Columns(1).Locked = True
                    sprGrp.ActiveSheet.Columns(1).CanFocus = False
                Else
                    sprGrp.ActiveSheet.RowCount = 0
                End If
                sprGrp.Visible = True
                lblgrpheader.Visible = True
            Else
                sprGrp.Visible = False
                lblgrpheader.Visible = False
            End If
        Catch ex As Exception
            XtraMessageBox.Show(Util.FormatErrorMessage(ex, ErrorMsgFormat.Long), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Resets the form to defaults and reloads everything: setting names, A4 portrait paper, 0.2
    ''' margins, blank header and footer messages, then the detail data and a fresh designer.
    ''' </summary>
    Private Sub InitializeAll(Optional ByVal IsloadFromReport As Boolean = False)
        Try
            Dim spr As FarPoint.Win.Spread.SheetView : spr = spPageSettings.ActiveSheet

            LoadSettingName(IsloadFromReport)

            ' The cast throws if the cell does not hold a combo cell type. That exception is
            ' caught below.
            Dim combo As FarPoint.Win.Spread.CellType.ComboBoxCellType = SpModule.ActiveSheet.Cells(ROW_SETTING, COL_SETTING).CellType
            combo.Editable = True
            spr.Cells(ROW_PAPER_KIND, 1).Text = "A4"
            ' This call reads the "A4" text written just above, so those two lines must stay in
            ' this order.
            LoadPaperHeightAndWidth()

            spr.Cells(ROW_PAPER_ORIENTATION, 1).Value = PAPER_ORIENTATION.PORTRAIT
            spr.Cells(ROW_PAPER_ORIENTATION, 1).Text = "Portrait"

            spr.Cells(ROW_TOP_MARGIN, 3).Text = 0.2
            spr.Cells(ROW_BOTTOM_MARGIN, 3).Text = 0.2
            spr.Cells(ROW_LEFT_MARGIN, 3).Text = 0.2
            spr.Cells(ROW_RIGHT_MARGIN, 3).Text = 0.2

            'clearing the messages in the header and footer spreads
            With SpHeaderMessage.ActiveSheet
                ' Only the first three message rows of each grid are cleared.
                .Cells(0, COL_MESSAGE).Text = ""
                .Cells(1, COL_MESSAGE).Text = ""
                .Cells(2, COL_MESSAGE).Text = ""
            End With

            With SpFooterMessage.ActiveSheet
                .Cells(0, COL_MESSAGE).Text = ""
                .Cells(1, COL_MESSAGE).Text = ""
                .Cells(2, COL_MESSAGE).Text = ""
            End With

            ' Runs after the message grids are cleared, because GetDataSet sizes its header and
            ' footer arrays from those grids.
            LoadDetailSection()

            ' A new designer is created on every initialisation. Its watermark keeps the existing
            ' font name and style but changes to 15 point and light grey.
            Rep = New ReportsPrintDesigner()
            Rep.Watermark.ForeColor = Color.LightGray
            Rep.Watermark.Font = New Font(Rep.Watermark.Font.Name, 15.0F, Rep.Watermark.Font.Style, GraphicsUnit.Point, CType(0, Byte))

        Catch ex As Exception
            XtraMessageBox.Show(Util.FormatErrorMessage(ex, ErrorMsgFormat.Long), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try
    End Sub
    ''' <summary>
    ''' Looks up the chosen paper name among the default printer's paper sizes. A match fills in the
    ''' height and width and locks those cells.
    ''' </summary>
    Private Sub LoadPaperHeightAndWidth()
        Try
            pd = New PrintDocument()
            pg = pd.DefaultPageSettings
            ps = pg.PrinterSettings
            Dim papername As String = spPageSettings.ActiveSheet.Cells(ROW_PAPER_KIND, 1).Text
            ' Unlocking first means that when no paper size matches, height and width stay
            ' editable for manual entry.
            spPageSettings.ActiveSheet.Cells(ROW_PAPER_HEIGHT, 1).Locked = False
            spPageSettings.ActiveSheet.Cells(ROW_PAPER_WIDTH, 1).Locked = False
            For Each p In ps.PaperSizes
                If p.PaperName = papername Then
                    spPageSettings.ActiveSheet.Cells(ROW_PAPER_KIND, 1).Text = papername
                    ' PaperSize dimensions are in hundredths of an inch, so A4 at 827 by 1169 is
                    ' shown as 8.27 by 11.69.
                    spPageSettings.ActiveSheet.Cells(ROW_PAPER_HEIGHT, 1).Text = p.Height / 100
                    spPageSettings.ActiveSheet.Cells(ROW_PAPER_WIDTH, 1).Text = p.Width / 100
                    spPageSettings.ActiveSheet.Cells(ROW_PAPER_HEIGHT, 1).Locked = True
                    spPageSettings.ActiveSheet.Cells(ROW_PAPER_WIDTH, 1).Locked = True
                    Exit For
                End If
            Next
        Catch ex As Exception
            XtraMessageBox.Show(Util.FormatErrorMessage(ex, ErrorMsgFormat.Long), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Closes FSpreadList only when the IsShowing flag is set, clearing the flag first. Errors here
    ''' are ignored so that disposal finishes.
    ''' </summary>
    Private Sub reportssprintsettings_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Try
            If Util.IsShowing = True Then
                Util.IsShowing = False
                MyForms.FSpreadList.Close()
            End If
            System.GC.Collect()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub reportssprintsettings_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Button2 (No) is the default. Answering No cancels the close and keeps the form open.
            If XtraMessageBox.Show("Do You Want To Exit From The Design?", MsgHeader, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                e.Cancel = True
            End If
        Catch ex As Exception
            XtraMessageBox.Show(Util.FormatErrorMessage(ex, ErrorMsgFormat.Long), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
End Class
