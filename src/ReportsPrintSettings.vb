' Holds the designer half of a report print settings form: the Dispose override, the control
' fields, the fixed row and column indexes, the form-level state and the constructor. Several
' groups of integer constants restart at 0, so an index only names a setting when paired with the
' grid or column it belongs to. Field initializers run before the constructor body, so the
' designer object and message header exist before InitializeComponent builds the controls.
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraPrinting
Imports System.Drawing.Printing
Imports System.IO
Imports System.Text
Imports Fennoren.ShopaidExceptions
Imports Fennoren.DShopaid.Data4Sql

Imports FarPoint.Win
Imports FarPoint.Win.Spread.CellType


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ReportsPrintSettings
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only on an explicit dispose; during finalization other managed
        ' objects may already be collected, and components stays Nothing when the designer added
        ' no components.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs whether or not disposing is True, so the form's own window resources
        ' are always released.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses in this class attach to these controls, and reassigning a
    ''' field moves the handlers to the new instance.
    ''' </summary>
    Friend WithEvents _lblHeader As System.Windows.Forms.Label
    Friend WithEvents BtnOpenDesign As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents spPageSettings As FarPoint.Win.Spread.FpSpread
    Friend WithEvents spPageSettings_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents SpModule As FarPoint.Win.Spread.FpSpread
    Friend WithEvents SpModule_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents _lblMeasure As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents TabControl1 As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents XtraTabPage1 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents XtraTabPage2 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents XtraTabPage3 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents spOrderOfDetailSec As FarPoint.Win.Spread.FpSpread
    Friend WithEvents spOrderOfDetailSec_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents SpHeaderMessage As FarPoint.Win.Spread.FpSpread
    Friend WithEvents SpHeaderMessage_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents SpFooterMessage As FarPoint.Win.Spread.FpSpread
    Friend WithEvents SpFooterMessage_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents XtraTabPage4 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents SpImport As FarPoint.Win.Spread.FpSpread
    Friend WithEvents SpImport_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents OFD As System.Windows.Forms.OpenFileDialog
    Friend WithEvents LblRollMessage As DevExpress.XtraEditors.LabelControl
    Friend WithEvents chkDefault As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents tButExit As System.Windows.Forms.ToolBarButton
    Friend WithEvents tButDelete As System.Windows.Forms.ToolBarButton
    Friend WithEvents tButImport As System.Windows.Forms.ToolBarButton
    Friend WithEvents tButExport As System.Windows.Forms.ToolBarButton
    Friend WithEvents tButPreview As System.Windows.Forms.ToolBarButton
    Friend WithEvents tButSaveAs As System.Windows.Forms.ToolBarButton
    Friend WithEvents tButSave As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents XtraTabPage5 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents sprImportDos As FarPoint.Win.Spread.FpSpread
    Friend WithEvents sprImportDos_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents sprGrp As FarPoint.Win.Spread.FpSpread
    Friend WithEvents sprGrp_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents lblgrpheader As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblmsg As DevExpress.XtraEditors.LabelControl

#Region "private variables"
    ''' <summary>
    ''' COL_MODULE and COL_SETTING are both 1, so the module and setting values sit in the same
    ''' column, told apart only by row 0 or row 1.
    ''' </summary>
    Private Const ROW_MODULE As Integer = 0
    Private Const ROW_SETTING As Integer = 1
    Private Const COL_MODULE As Integer = 1
    Private Const COL_SETTING As Integer = 1

    'Page Setting
    Private Const ROW_PAPER_KIND As Integer = 0
    ''' <summary>
    ''' Paper kind, height, width, orientation and the two autocut entries occupy rows 0 through 5
    ''' in order.
    ''' </summary>
    Private Const ROW_PAPER_HEIGHT As Integer = 1
    Private Const ROW_PAPER_WIDTH As Integer = 2
    Private Const ROW_PAPER_ORIENTATION As Integer = 3
    Private Const ROW_AUTOCUT As Integer = 4
    Private Const ROW_AUTOCUT_SEQ As Integer = 5
    ''' <summary>
    ''' Margins restart at 0, so ROW_TOP_MARGIN equals ROW_PAPER_KIND; for example, row 4 means
    ''' autocut in the first group and cash drawer in this one.
    ''' </summary>
    Private Const ROW_TOP_MARGIN As Integer = 0
    Private Const ROW_BOTTOM_MARGIN As Integer = 1
    Private Const ROW_LEFT_MARGIN As Integer = 2
    Private Const ROW_RIGHT_MARGIN As Integer = 3
    Private Const ROW_CASHDRAW As Integer = 4
    Private Const ROW_CASHDRAW_SEQ As Integer = 5


    '''''Bill Print Setting
    Private Const ROW_PRINT_COPY As Integer = 0
    ''' <summary>
    ''' Bill print rows again start at 0, sharing row numbers with both page groups above.
    ''' </summary>
    Private Const ROW_ORDER_BY As Integer = 1
    Private Const ROW_FREE_COLS As Integer = 2
    Private Const ROW_BLANK_COLS As Integer = 3

    '' Order Detail Section
    Private Const COL_SECID As Integer = 0
    ''' <summary>
    ''' Section columns run 0 to 3: id, name, heading and the don't-print flag.
    ''' </summary>
    Private Const COL_SECNAME As Integer = 1
    Private Const COL_SECHEADING As Integer = 2
    Private Const COL_SECDONTPRINT As Integer = 3


    ''' <summary>
    ''' Message entries use column 0 only.
    ''' </summary>
    Private Const COL_MESSAGE As Integer = 0

    '''MAX DETAIL ROWS TO DISPLAY
    Private Const MAX_DETAIL_ROWS_DISPLAY As Integer = 10


    'IMPORT Tab
    Private Const ROW_IMP_FILE1 As Integer = 0
    ''' <summary>
    ''' Import rows 0 to 5 run in order from the first file through to the import action.
    ''' </summary>
    Private Const ROW_IMP_FILE2 As Integer = 1
    Private Const ROW_IMP_MODULE As Integer = 2
    Private Const ROW_IMP_SETTING As Integer = 3
    Private Const ROW_IMP_SAVEAS As Integer = 4
    Private Const ROW_IMP_IMPORT As Integer = 5
#End Region

#Region "Variable"
    ''VARIABLE to store return from another form
    Public MenuId As Integer

    ''' <summary>
    ''' Created as a field initializer, so a designer instance exists as soon as this form is
    ''' constructed, even if it is never opened.
    ''' </summary>
    Dim Rep As New ReportsPrintDesigner

    Private DsPRINT As DataSet
    Private rptaction As Fennoren.DShopaid.Data4Sql.ReportAction

    Private DEvXMessageBox As DevExpress.XtraEditors.XtraMessageBox
    ''' <summary>
    ''' Evaluated once per form. Or evaluates both comparisons, and IIf returns Object converted to
    ''' String. For example, PackageId 6 gives "Shopaid.Net-DE", while 2 gives "Shopaid.Net-RE".
    ''' </summary>
    Private MsgHeader As String = IIf(Fennoren.Win.DShopaid.Helper.Util.PackageId = 1 Or Fennoren.Win.DShopaid.Helper.Util.PackageId = 6, "Shopaid.Net-DE", "Shopaid.Net-RE")


    ''' <summary>
    ''' None of the four collections is created here, so each is Nothing until assigned.
    ''' </summary>
    Private DefaultParams As MyParameterCollection
    Private InputParams As MyParameterCollection
    Private SectionParams As MyParameterCollection
    Private AllParams As MyParameterCollection



    Private sProcedureName As String
    Private sResultNames As String

    ''' <summary>
    ''' The print document, page, printer and paper size objects start as Nothing.
    ''' </summary>
    Private pd As PrintDocument
    Private pg As PageSettings
    Private ps As PrinterSettings
    Private p As PaperSize

    ''' <summary>
    ''' Height and width default to 0 until set.
    ''' </summary>
    Private dHeight As Double
    Private dWidth As Double
    Private sPaperKind As String


    Private RPos As Single
    Private CPos As Single


    Private LastImportFilePath As String
    Private Rights2DelPrintSetting As Integer

    '' VARIABLE to set encoding type while reading file
    Private encoding As UTF8Encoding

    Private RepUtility As RepPrintUtility


    ''' <summary>
    ''' These public fields default to 0 or Nothing, so the caller must set them before the form
    ''' uses them.
    ''' </summary>
    Public Reportid As Integer
    Public selectmode As String
    Public storedProcedurename As String
    Public ReportParams As MyParameterCollection
    Public inputparam1 As FarPoint.Win.Spread.FpSpread
    Public inputparam2 As FarPoint.Win.Spread.FpSpread
    Public inputparam3 As FarPoint.Win.Spread.FpSpread
    ''' <summary>
    ''' Flags start False and Tlength starts at 0 for each new form instance.
    ''' </summary>
    Dim subtotalexists As Boolean = False
    Dim DosDs As DataSet
    Dim isvalidsetting As Boolean = False
    Dim Tlength As Integer = 0
    Dim chkcell As CheckBoxCellType
#End Region

    ''' <summary>
    ''' InitializeComponent creates the controls held in the WithEvents fields, so any code that
    ''' touches them must run after this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
