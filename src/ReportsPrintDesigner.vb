' A DevExpress report that prepares its data, numbering and page size at run time. When the
' designer loads, it snapshots Params. Each parameter submit rebuilds the parameter list from that
' snapshot, saves the detail sort order, fills Dsprint through WinUtility and binds it. Before
' printing, it walks every band and hooks control handlers that fill SNO, GRPSNO and "{0:WORD}"
' amount-in-words text, and for a page height of zero it sizes one long page to fit all rows.
' After printing, it resets the counters and restores the saved sort fields. The handlers share
' the state kept in Sno, GrpSno, GrpHeaderBnd, RollPaper and DetailOrders.
Imports DevExpress.XtraReports.UI
Imports Fennoren.Win.DShopaid.Helper
Imports WsPrinting.Common
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports System.Runtime.InteropServices
Imports DevExpress.XtraReports.Parameters
Imports System.ComponentModel
Imports DevExpress.XtraReports.UserDesigner

Public Class ReportsPrintDesigner
    Inherits XtraReport

    ''' <summary>
    ''' Working parameters. ReportsPrintDesigner_ParametersRequestSubmit replaces them with a clone
    ''' of SharedParams on each submit, so they must be set before the designer loads.
    ''' </summary>
    Public Params As PrintParams
    ''' <summary>
    ''' Clone of Params taken in WindowsPrintDesigner_DesignerLoaded, which each parameter submit
    ''' starts from again.
    ''' </summary>
    Public SharedParams As PrintParams
    ''' <summary>
    ''' Dataset filled by WinUtility.SetAllInfoToReport and bound as DataSource. Its first table
    ''' drives the roll-paper height, and header and footer text is read from row 0 of the named
    ''' table.
    ''' </summary>
    Public Dsprint As DataSet
    Public bFreeColFound, bDiscColFound As Boolean
    Public sDesignedFreeColName As String
    Public sDesignedDiscColName As String
    Public sDesignedQtyColName As String
    Public sDiscColName As String
    Dim Detail As New DetailBand
    ''' <summary>
    ''' Copy of the detail band's sort fields, taken at parameter submit and put back after each
    ''' print. It stays Nothing until the first submit.
    ''' </summary>
    Dim DetailOrders() As GroupField
    ''' <summary>
    ''' Last leaf or container visited by AddEvent. AddFreeRow is hooked to its AfterPrint.
    ''' </summary>
    Dim LastDetailCtrl As XRControl
    Dim FreeReport As DetailReportBand
    ''' <summary>
    ''' Row counter shown by SNO-bound controls. It is raised once per data row, so starting at 0
    ''' makes the first row show 1.
    ''' </summary>
    Dim Sno As Integer
    ''' <summary>
    ''' Group counter shown by GRPSNO-bound controls. It starts at 1 because the first row never
    ''' triggers an increment.
    ''' </summary>
    Dim GrpSno As Integer = 1
    Dim DetailUsedHeight As Double
    ''' <summary>
    ''' True when the page height was 0 at print start. Controls then get CanGrow = False, so the
    ''' bands keep the heights used in the page-height sum.
    ''' </summary>
    Dim RollPaper As Boolean
    Friend WinUtility As RepPrintUtility
    Dim GrpHeaderBnd As GroupHeaderBand
    Dim lastCategory As String = ""
    Dim pageNumber As Integer = 0

#Region " Designer generated code "

    'XtraReport overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Designer
    'It can be modified using the Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'ReportsPrintDesigner
        '
        Me.ScriptLanguage = DevExpress.XtraReports.ScriptLanguage.VisualBasic
        Me.Version = "8.2"
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub

#End Region
    Public Sub New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        WinUtility = New RepPrintUtility
        ' Both print events are hooked here in addition to the Handles clause on
        ' WindowsPrintDesigner_BeforePrint, so two BeforePrint handlers run for every print.
        AddHandler AfterPrint, New EventHandler(AddressOf Me.RepAfterPrintEvent)
        AddHandler BeforePrint, New Drawing.Printing.PrintEventHandler(AddressOf Me.RepBeforePrintEvent)
        Detail = Me.Bands.GetBandByType(GetType(DetailReportBand))
    End Sub

    Private Sub RepAfterPrintEvent(ByVal Sender As Object, ByVal e As System.EventArgs)

        Try
            ' Resetting here makes the next print or preview number rows and groups from 1 again.
            Sno = 0
            GrpSno = 1
            ' When a parameter submit has run, the detail band's sort fields are reset to the list
            ' saved there, taken before SetAllInfoToReport ran.
            If Not DetailOrders Is Nothing Then
                Dim DBand As DetailBand = Me.Bands.GetBandByType(GetType(DetailBand))
                DBand.SortFields.Clear()
                Dim Fld As GroupField
                For Each Fld In DetailOrders
                    DBand.SortFields.Add(Fld)
                Next
            End If
        Catch ex As Exception
            XtraMessageBox.Show(Util.FormatErrorMessage(ex, ErrorMsgFormat.MessageAllwithHeader), msgheader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub
    Private Sub RepBeforePrintEvent(ByVal Sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs)
        Try
            ' A zero page height marks roll paper. Other sizes keep their designed page size.
            If Me.PageSize.Height = 0 Then
                Dim OtherBandsHeight As Double
                Dim Bnd As Band
                ' GrpFoots counts the footers met so far, so footers take levels 0, 1, 2 in band
                ' order. The first footer met is paired with the first group header.
                Dim GrpHeads As New List(Of GroupHeaderBand), GrpFoots As Integer
                For Each Bnd In Me
                    If TypeOf Bnd Is GroupHeaderBand Then GrpHeads.Add(Bnd)
                Next
                For Each Bnd In Me
                    If Not TypeOf Bnd Is DetailBand Then
                        ' A group band prints once per group: the k-th group header or footer
                        ' groups by the fields of the first k group headers, so it counts the
                        ' distinct values of those fields in the first table.
                        Dim Times As Integer = 1
                        ' Bands that are neither group headers nor footers get level -1 and are
                        ' added once.
                        Dim Level As Integer = If(TypeOf Bnd Is GroupHeaderBand, GrpHeads.IndexOf(Bnd), If(TypeOf Bnd Is GroupFooterBand, GrpFoots, -1))
                        If TypeOf Bnd Is GroupFooterBand Then GrpFoots += 1
                        ' A footer with no matching header, such as a third footer with two
                        ' headers, also falls back to Times = 1.
                        If Level >= 0 AndAlso Level < GrpHeads.Count Then
                            Dim GrpFields As New List(Of String)
                            For Each GrpHead As GroupHeaderBand In GrpHeads.Take(Level + 1)
                                For Each fld As GroupField In GrpHead.GroupFields
                                    ' Group fields that are not columns of the first table are
                                    ' skipped. If none remain, the band counts once.
                                    If Me.Dsprint.Tables(0).Columns.Contains(fld.FieldName) Then GrpFields.Add(fld.FieldName)
                                Next
                            Next
                            ' ToTable(True, ...) keeps distinct rows of the chosen columns. For
                            ' example, Category values A, A, B, C give 3 rows, so a 20-high header
                            ' adds 60.
                            If GrpFields.Count > 0 Then Times = Me.Dsprint.Tables(0).DefaultView.ToTable(True, GrpFields.ToArray).Rows.Count
                        End If
                        OtherBandsHeight += Bnd.Height * Times
                    End If
                Next
                ' For roll paper the page is sized to fit every row with no page break: rows of
                ' the first table times the detail band height, plus all other bands (group bands
                ' once per group) and both margins. For example, 12 rows × 25 + 150 of other bands
                ' + 20 + 20 of margins gives 490.
                Me.PageSize = New Size(Me.PageSize.Width, (Me.Dsprint.Tables(0).Rows.Count * Me.Bands.GetBandByType(GetType(DetailBand)).Height) + OtherBandsHeight + Me.Margins.Top + Me.Margins.Bottom)
            End If
        Catch ex As Exception
            XtraMessageBox.Show(Util.FormatErrorMessage(ex, ErrorMsgFormat.MessageAllwithHeader), msgheader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    Private Sub HeaderFooterDataBeforePrint(ByVal Sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs)
        Try
            ' The binding's DataMember is read as "Table.Column". Splitting into at most 2 parts
            ' keeps any further dots in the column name.
            Dim Ctl As XRControl = Sender
            If Ctl.DataBindings.Count > 0 Then
                Dim arColumn As String() = Split(Ctl.DataBindings(0).DataMember, ".", 2)
                Dim tablename As String = arColumn(0)
                Dim columnname As String = arColumn(1)
                Try
                    ' Header and footer bands print once, so their value comes from the first row
                    ' of the named table, not the current row.
                    If Dsprint.Tables.Count > 0 AndAlso Dsprint.Tables.Contains(tablename) AndAlso Dsprint.Tables(tablename).Rows.Count > 0 Then

                        If Dsprint.Tables.Count > 0 AndAlso Dsprint.Tables(tablename).Columns.Contains(columnname) AndAlso Not IsDBNull(Dsprint.Tables(tablename).Rows(0)(columnname)) Then
                            ' Only the "{0:WORD}" format, in any case, is replaced. Other bindings
                            ' and DBNull values keep the text the binding produced.
                            If Ctl.DataBindings(0).FormatString.ToUpper = "{0:WORD}" Then
                                Ctl.Text = Util.AmountInWords(CStr(Dsprint.Tables(tablename).Rows(0)(columnname)))
                            End If
                        End If

                    End If
                Catch ex As Exception
                    XtraMessageBox.Show(Util.FormatErrorMessage(ex, ErrorMsgFormat.MessageAllwithHeader), msgheader, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try

            End If
        Catch ex As Exception
            XtraMessageBox.Show(Util.FormatErrorMessage(ex, ErrorMsgFormat.MessageAllwithHeader), msgheader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    Private Sub WindowsPrintDesigner_BeforePrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles MyBase.BeforePrint
        Try
            ' Only RollPaper is set here. RepBeforePrintEvent tests the same zero height itself to
            ' compute the page size.
            If Me.PageSize.Height = 0 Then
                RollPaper = True
            End If
            ' Runs on every print. The handler helpers remove before adding, so repeated prints do
            ' not stack handlers.
            AddEventForBindingControls()
        Catch ex As Exception
            XtraMessageBox.Show(Util.FormatErrorMessage(ex, ErrorMsgFormat.MessageAllwithHeader), msgheader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    Private Sub WindowsPrintDesigner_DataSourceRowChanged(ByVal sender As System.Object, ByVal e As DevExpress.XtraReports.UI.DataSourceRowEventArgs) Handles MyBase.DataSourceRowChanged
        Try
            ' Fires as the report moves to each data row, before that row's controls print, so
            ' SNO-bound controls see the new number.
            Sno += 1
            ' GrpHeaderBnd is the last group header met by AddEventForBindingControls. With nested
            ' groups, only that band's fields advance GrpSno.
            If GrpHeaderBnd IsNot Nothing Then
                Dim fld As GroupField
                For Each fld In GrpHeaderBnd.GroupFields
                    ' Any differing group field starts a new group. Exit For counts a row once
                    ' even when several fields change together. The first row has no previous
                    ' value and stays in group 1.
                    If Not Me.GetPreviousColumnValue(fld.FieldName) Is Nothing AndAlso Me.GetPreviousColumnValue(fld.FieldName).ToString <> Me.GetCurrentColumnValue(fld.FieldName).ToString Then
                        GrpSno += 1
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            XtraMessageBox.Show(Util.FormatErrorMessage(ex, ErrorMsgFormat.MessageAllwithHeader), msgheader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    Private Sub WindowsPrintDesigner_DesignerLoaded(ByVal sender As Object, ByVal e As DevExpress.XtraReports.UserDesigner.DesignerLoadedEventArgs) Handles MyBase.DesignerLoaded
        Try
            ' The snapshot is cloned so that changes made to Params during a submit do not alter
            ' the copy later submits start from.
            SharedParams = Params.Clone()
        Catch ex As Exception
            XtraMessageBox.Show(Util.FormatErrorMessage(ex, ErrorMsgFormat.MessageAllwithHeader), msgheader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    Private Sub WindowsPrintDesigner_ParametersRequestBeforeShow(ByVal sender As Object, ByVal e As DevExpress.XtraReports.Parameters.ParametersRequestEventArgs) Handles MyBase.ParametersRequestBeforeShow

    End Sub
    Private Sub ReportDesigner_ParametersRequestSubmit(ByVal sender As Object, ByVal e As DevExpress.XtraReports.Parameters.ParametersRequestEventArgs) Handles MyBase.ParametersRequestSubmit
        Try
            ' Each submit starts from this report's snapshot, taken at designer load or preview.
            Params = CType(SharedParams.Clone, PrintParams)
            Dim pinfo As ParameterInfo

            ' The detail band is looked up again because its sort fields are copied into
            ' DetailOrders below.
            Detail = Me.Bands.GetBandByType(GetType(DetailBand))
            ' A new collection drops the parameters of any earlier submit. The dialog values are
            ' added first and InputDefaultParameters after them, so a name in both lists appears
            ' twice with the dialog value first.
            Params.Parameters = New MyParameterCollection()
            For Each pinfo In e.ParametersInformation
                Params.Parameters.Add(New MyParameter(pinfo.Parameter.Name, pinfo.Parameter.Value))
            Next

            Dim Param As MyParameter
            For Each Param In Params.InputDefaultParameters
                Params.Parameters.Add(New MyParameter(Param.ParameterName, Param.parameterValue))
            Next

            Dim idx As Integer
            ' With no sort fields this makes an empty array, not Nothing. The after-print restore
            ' then clears the sort fields and adds none.
            ReDim DetailOrders(Detail.SortFields.Count - 1)
            For idx = 0 To Detail.SortFields.Count - 1
                DetailOrders(idx) = Detail.SortFields(idx)
            Next

            ' The data is filled before it is bound to DataSource, so the bands see the new tables
            ' on this run.
            WinUtility.SetAllInfoToReport(Me, Dsprint, Util.UserCon, Nothing, True)
            DataSource = Dsprint
        Catch ex As Exception
            XtraMessageBox.Show(Util.FormatErrorMessage(ex, ErrorMsgFormat.MessageAllwithHeader), msgheader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub
    ''' <summary>
    ''' Returns, through CtlNew, a new empty control of the same XtraReports class as ctl. Only the
    ''' type is copied, not properties or children. The first matching TypeOf branch wins, and a
    ''' type not listed leaves CtlNew unchanged.
    ''' </summary>
    Private Sub AssignType(ByRef CtlNew As Object, ByVal ctl As Object)
        Try
            If TypeOf ctl Is XRLabel Then
                CtlNew = New XRLabel
            ElseIf TypeOf ctl Is XRCheckBox Then
                CtlNew = New XRCheckBox
            ElseIf TypeOf ctl Is XRRichText Then
                CtlNew = New XRRichText
            ElseIf TypeOf ctl Is XRPictureBox Then
                CtlNew = New XRPictureBox
            ElseIf TypeOf ctl Is XRPanel Then
                CtlNew = New XRPanel
            ElseIf TypeOf ctl Is XRTable Then
                CtlNew = New XRTable
            ElseIf TypeOf ctl Is XRTableRow Then
                CtlNew = New XRTableRow
            ElseIf TypeOf ctl Is XRTableCell Then
                CtlNew = New XRTableCell
            ElseIf TypeOf ctl Is XRLine Then
                CtlNew = New XRLine
            ElseIf TypeOf ctl Is XRShape Then
                CtlNew = New XRShape
            ElseIf TypeOf ctl Is XRBarCode Then
                CtlNew = New XRBarCode
            ElseIf TypeOf ctl Is XRZipCode Then
                CtlNew = New XRZipCode
            ElseIf TypeOf ctl Is XRChart Then
                CtlNew = New XRChart
            ElseIf TypeOf ctl Is XRPivotGrid Then
                CtlNew = New XRPivotGrid
            ElseIf TypeOf ctl Is XRPageInfo Then
                CtlNew = New XRPageInfo
            ElseIf TypeOf ctl Is XRPageBreak Then
                CtlNew = New XRPageBreak
            ElseIf TypeOf ctl Is XRCrossBandLine Then
                CtlNew = New XRCrossBandLine
            ElseIf TypeOf ctl Is XRCrossBandBox Then
                CtlNew = New XRCrossBandBox
            End If
        Catch ex As Exception
            XtraMessageBox.Show(Util.FormatErrorMessage(ex, ErrorMsgFormat.MessageAllwithHeader), msgheader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    Private Sub AssignDataBinding(ByVal Ctl As XRControl)
    End Sub
    ''' <summary>
    ''' Walks every band. Detail and group header controls get the per-row handler, and all other
    ''' bands get the header and footer handler that reads row 0.
    ''' </summary>
    Private Sub AddEventForBindingControls()
        Try
            Dim Band As Band
            Dim Ctl As XRControl
            For Each Band In Me
                If TypeOf Band Is DetailBand Or TypeOf Band Is GroupHeaderBand Then
                    If TypeOf Band Is GroupHeaderBand Then
                        ' Each group header overwrites GrpHeaderBnd, so the last one in band order
                        ' is kept for group numbering.
                        GrpHeaderBnd = Band
                    End If

                    For Each Ctl In Band
                        AddEvent(Ctl)
                    Next
                    ' LastDetailCtrl now holds the last top-level control of this band. AddFreeRow
                    ' is removed before it is added, so printing again leaves only one
                    ' subscription.
                    If Not LastDetailCtrl Is Nothing Then
                        RemoveHandler LastDetailCtrl.AfterPrint, AddressOf AddFreeRow
                        AddHandler LastDetailCtrl.AfterPrint, AddressOf AddFreeRow
                    End If
                Else
                    For Each Ctl In Band
                        AddHeaderFooterEvent(Ctl)
                    Next
                End If
            Next
        Catch ex As Exception
            XtraMessageBox.Show(Util.FormatErrorMessage(ex, ErrorMsgFormat.MessageAllwithHeader), msgheader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    Private Sub AddFreeRow(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    ''' <summary>
    ''' Recurses through containers. Only leaf controls get AssignFreeString. Under RollPaper, every
    ''' child and leaf is fixed in height.
    ''' </summary>
    Private Sub AddEvent(ByVal Ctl As XRControl)
        Try
            If Not Ctl.HasChildren Then
                ' Removing first keeps one handler per control, because this runs on every print.
                RemoveHandler Ctl.BeforePrint, AddressOf Me.AssignFreeString
                AddHandler Ctl.BeforePrint, AddressOf Me.AssignFreeString
                LastDetailCtrl = Ctl
                If RollPaper Then
                    Ctl.CanGrow = False
                End If
            Else
                Dim c As XRControl
                For Each c In Ctl
                    AddEvent(c)
                    If RollPaper Then
                        c.CanGrow = False
                    End If
                Next
                ' For a container, LastDetailCtrl ends on the container itself, not its last leaf.
                LastDetailCtrl = Ctl
            End If
        Catch ex As Exception
            XtraMessageBox.Show(Util.FormatErrorMessage(ex, ErrorMsgFormat.MessageAllwithHeader), msgheader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    Private Sub AssignFreeString(ByVal Sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs)
        Try
            Dim Ctl As XRControl = Sender

            Dim ColName As String
            If Ctl.DataBindings.Count > 0 Then
                ' The first binding's text, without its brackets and upper-cased, is used as the
                ' column name. For example, "[sno]" becomes "SNO".
                ColName = UCase(Ctl.DataBindings(0).ToString.TrimStart("[").TrimEnd("]"))
                If ColName = "SNO" Then
                    Ctl.Text = CStr(Sno)
                End If
                If ColName = "GRPSNO" Then
                    Ctl.Text = CStr(GrpSno)
                End If
                ' The amount-in-words value is read from the current data row by the same column
                ' name. A DBNull value leaves the bound text in place.
                If Ctl.DataBindings(0).FormatString.ToUpper = "{0:WORD}" Then
                    If Not IsDBNull(GetCurrentRow.Row(ColName)) Then
                        Ctl.Text = Util.AmountInWords(GetCurrentRow.Row(ColName))
                    End If
                End If
            End If
        Catch ex As Exception
            XtraMessageBox.Show(Util.FormatErrorMessage(ex, ErrorMsgFormat.MessageAllwithHeader), msgheader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Mirrors AddEvent for header and footer bands. It hooks HeaderFooterDataBeforePrint on leaf
    ''' controls and does not change LastDetailCtrl.
    ''' </summary>
    Private Sub AddHeaderFooterEvent(ByVal Ctl As XRControl)
        Try
            If Not Ctl.HasChildren Then
                RemoveHandler Ctl.BeforePrint, AddressOf Me.HeaderFooterDataBeforePrint
                AddHandler Ctl.BeforePrint, AddressOf Me.HeaderFooterDataBeforePrint
                If RollPaper Then
                    Ctl.CanGrow = False
                End If
            Else
                Dim c As XRControl
                For Each c In Ctl
                    AddHeaderFooterEvent(c)
                    If RollPaper Then
                        c.CanGrow = False
                    End If
                Next
            End If
        Catch ex As Exception
            XtraMessageBox.Show(Util.FormatErrorMessage(ex, ErrorMsgFormat.MessageAllwithHeader), msgheader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True when any control in the band's tree has a first binding that names sColName,
    ''' ignoring case and brackets.
    ''' </summary>
    Private Function FindDataColumn(ByVal Band As Band, ByVal sColName As String) As Boolean
        Try
            Dim xc As XRControl

            Dim Ctl As XRControl = Nothing
            ' The band's top-level controls are searched in turn until one holds the column.
            For Each xc In CType(Band, XRControl).Controls
                Ctl = FindColumn(xc, sColName)
                If Not Ctl Is Nothing Then Exit For
            Next

            If Ctl Is Nothing Then Return False
            Return True
        Catch ex As Exception
            XtraMessageBox.Show(Util.FormatErrorMessage(ex, ErrorMsgFormat.MessageAllwithHeader), msgheader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Function
    ''' <summary>
    ''' Depth-first search that returns the first leaf whose first binding matches sColName,
    ''' ignoring case and brackets. It returns Nothing when none matches.
    ''' </summary>
    Private Function FindColumn(ByVal Ctl As XRControl, ByVal sColName As String) As XRControl
        Try
            If Ctl.HasChildren Then
                Dim xc, FoundCtl As XRControl
                For Each xc In Ctl
                    FoundCtl = FindColumn(xc, sColName)
                    If Not FoundCtl Is Nothing Then
                        Return FoundCtl
                    End If
                Next
            Else
                If UCase(Ctl.DataBindings(0).ToString.TrimEnd("]").TrimStart("[")) = UCase(sColName) Then
                    Return Ctl
                End If
            End If
            Return Nothing
        Catch ex As Exception
            XtraMessageBox.Show(Util.FormatErrorMessage(ex, ErrorMsgFormat.MessageAllwithHeader), msgheader, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return Nothing
        End Try
    End Function
End Class
