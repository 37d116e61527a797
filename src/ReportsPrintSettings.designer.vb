Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win
Imports System.Globalization

Partial Class ReportsPrintSettings
    Inherits DevExpress.XtraEditors.XtraForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ReportsPrintSettings))
        Dim LineBorder6 As FarPoint.Win.LineBorder = New FarPoint.Win.LineBorder(System.Drawing.SystemColors.MenuBar, 1, True, True, False, False)
        Dim NumberCellType1 As FarPoint.Win.Spread.CellType.NumberCellType = New FarPoint.Win.Spread.CellType.NumberCellType
        Dim NumberCellType2 As FarPoint.Win.Spread.CellType.NumberCellType = New FarPoint.Win.Spread.CellType.NumberCellType
        Dim NumberCellType3 As FarPoint.Win.Spread.CellType.NumberCellType = New FarPoint.Win.Spread.CellType.NumberCellType
        Dim ComboBoxCellType1 As FarPoint.Win.Spread.CellType.ComboBoxCellType = New FarPoint.Win.Spread.CellType.ComboBoxCellType
        Dim LineBorder2 As FarPoint.Win.LineBorder = New FarPoint.Win.LineBorder(System.Drawing.SystemColors.MenuBar, 1, True, False, False, False)
        Dim GeneralCellType1 As FarPoint.Win.Spread.CellType.GeneralCellType = New FarPoint.Win.Spread.CellType.GeneralCellType
        Dim NumberCellType4 As FarPoint.Win.Spread.CellType.NumberCellType = New FarPoint.Win.Spread.CellType.NumberCellType
        Dim LineBorder4 As FarPoint.Win.LineBorder = New FarPoint.Win.LineBorder(System.Drawing.SystemColors.MenuBar, 1, False, True, False, False)
        Dim LineBorder5 As FarPoint.Win.LineBorder = New FarPoint.Win.LineBorder(System.Drawing.SystemColors.MenuBar, 2, True, True, False, False)
        Dim TextCellType1 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType
        Dim ComboBoxCellType2 As FarPoint.Win.Spread.CellType.ComboBoxCellType = New FarPoint.Win.Spread.CellType.ComboBoxCellType
        Dim LineBorder1 As FarPoint.Win.LineBorder = New FarPoint.Win.LineBorder(System.Drawing.SystemColors.MenuBar, 2, True, False, False, False)
        Dim LineBorder3 As FarPoint.Win.LineBorder = New FarPoint.Win.LineBorder(System.Drawing.SystemColors.MenuBar, 2, False, True, False, False)
        Dim ButtonCellType1 As FarPoint.Win.Spread.CellType.ButtonCellType = New FarPoint.Win.Spread.CellType.ButtonCellType
        Dim ButtonCellType2 As FarPoint.Win.Spread.CellType.ButtonCellType = New FarPoint.Win.Spread.CellType.ButtonCellType
        Dim TextCellType2 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType3 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType4 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType
        Dim ButtonCellType3 As FarPoint.Win.Spread.CellType.ButtonCellType = New FarPoint.Win.Spread.CellType.ButtonCellType
        Dim CultureInfo1 As System.Globalization.CultureInfo = New System.Globalization.CultureInfo("en-US", False)
        Dim LineBorder7 As FarPoint.Win.LineBorder = New FarPoint.Win.LineBorder(System.Drawing.SystemColors.MenuBar, 2, True, False, False, False)
        Dim CheckBoxCellType1 As FarPoint.Win.Spread.CellType.CheckBoxCellType = New FarPoint.Win.Spread.CellType.CheckBoxCellType
        Dim TextCellType5 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType
        Dim ComboBoxCellType3 As FarPoint.Win.Spread.CellType.ComboBoxCellType = New FarPoint.Win.Spread.CellType.ComboBoxCellType
        Dim TextCellType6 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType
        Dim ButtonCellType4 As FarPoint.Win.Spread.CellType.ButtonCellType = New FarPoint.Win.Spread.CellType.ButtonCellType
        Me._lblHeader = New System.Windows.Forms.Label
        Me.BtnOpenDesign = New DevExpress.XtraEditors.SimpleButton
        Me.spPageSettings = New FarPoint.Win.Spread.FpSpread
        Me.spPageSettings_Sheet1 = New FarPoint.Win.Spread.SheetView
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog
        Me.SpModule = New FarPoint.Win.Spread.FpSpread
        Me.SpModule_Sheet1 = New FarPoint.Win.Spread.SheetView
        Me._lblMeasure = New DevExpress.XtraEditors.LabelControl
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.TabControl1 = New DevExpress.XtraTab.XtraTabControl
        Me.XtraTabPage1 = New DevExpress.XtraTab.XtraTabPage
        Me.LblRollMessage = New DevExpress.XtraEditors.LabelControl
        Me.XtraTabPage3 = New DevExpress.XtraTab.XtraTabPage
        Me.SpFooterMessage = New FarPoint.Win.Spread.FpSpread
        Me.SpFooterMessage_Sheet1 = New FarPoint.Win.Spread.SheetView
        Me.SpHeaderMessage = New FarPoint.Win.Spread.FpSpread
        Me.SpHeaderMessage_Sheet1 = New FarPoint.Win.Spread.SheetView
        Me.XtraTabPage4 = New DevExpress.XtraTab.XtraTabPage
        Me.SpImport = New FarPoint.Win.Spread.FpSpread
        Me.SpImport_Sheet1 = New FarPoint.Win.Spread.SheetView
        Me.XtraTabPage2 = New DevExpress.XtraTab.XtraTabPage
        Me.spOrderOfDetailSec = New FarPoint.Win.Spread.FpSpread
        Me.spOrderOfDetailSec_Sheet1 = New FarPoint.Win.Spread.SheetView
        Me.XtraTabPage5 = New DevExpress.XtraTab.XtraTabPage
        Me.lblgrpheader = New DevExpress.XtraEditors.LabelControl
        Me.sprGrp = New FarPoint.Win.Spread.FpSpread
        Me.sprGrp_Sheet1 = New FarPoint.Win.Spread.SheetView
        Me.sprImportDos = New FarPoint.Win.Spread.FpSpread
        Me.sprImportDos_Sheet1 = New FarPoint.Win.Spread.SheetView
        Me.OFD = New System.Windows.Forms.OpenFileDialog
        Me.chkDefault = New DevExpress.XtraEditors.CheckEdit
        Me.tButExit = New System.Windows.Forms.ToolBarButton
        Me.tButDelete = New System.Windows.Forms.ToolBarButton
        Me.tButImport = New System.Windows.Forms.ToolBarButton
        Me.tButExport = New System.Windows.Forms.ToolBarButton
        Me.tButPreview = New System.Windows.Forms.ToolBarButton
        Me.tButSaveAs = New System.Windows.Forms.ToolBarButton
        Me.tButSave = New System.Windows.Forms.ToolBarButton
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.lblmsg = New DevExpress.XtraEditors.LabelControl
        CType(Me.spPageSettings, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spPageSettings_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SpModule, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SpModule_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.XtraTabPage1.SuspendLayout()
        Me.XtraTabPage3.SuspendLayout()
        CType(Me.SpFooterMessage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SpFooterMessage_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SpHeaderMessage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SpHeaderMessage_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.XtraTabPage4.SuspendLayout()
        CType(Me.SpImport, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SpImport_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.XtraTabPage2.SuspendLayout()
        CType(Me.spOrderOfDetailSec, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spOrderOfDetailSec_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.XtraTabPage5.SuspendLayout()
        CType(Me.sprGrp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sprGrp_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sprImportDos, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sprImportDos_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkDefault.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_lblHeader
        '
        Me._lblHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me._lblHeader.Font = New System.Drawing.Font("Tahoma", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblHeader.ForeColor = System.Drawing.Color.Gold
        Me._lblHeader.Location = New System.Drawing.Point(0, 43)
        Me._lblHeader.Name = "_lblHeader"
        Me._lblHeader.Size = New System.Drawing.Size(1026, 33)
        Me._lblHeader.TabIndex = 0
        Me._lblHeader.Text = "PRINT CUSTOMIZATION"
        Me._lblHeader.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BtnOpenDesign
        '
        Me.BtnOpenDesign.Appearance.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnOpenDesign.Appearance.Options.UseFont = True
        Me.BtnOpenDesign.Location = New System.Drawing.Point(586, 79)
        Me.BtnOpenDesign.Name = "BtnOpenDesign"
        Me.BtnOpenDesign.Size = New System.Drawing.Size(434, 50)
        Me.BtnOpenDesign.TabIndex = 4
        Me.BtnOpenDesign.Text = "Open Designer"
        '
        'spPageSettings
        '
        Me.spPageSettings.AccessibleDescription = "spPageSettings, Sheet1, Row 0, Column 0, Paper Kind"
        Me.spPageSettings.BackColor = System.Drawing.Color.Transparent
        Me.spPageSettings.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.spPageSettings.EditModeReplace = True
        Me.spPageSettings.FocusRenderer = New FarPoint.Win.Spread.CustomFocusIndicatorRenderer(CType(resources.GetObject("spPageSettings.FocusRenderer"), System.Drawing.Bitmap), 1)
        Me.spPageSettings.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.spPageSettings.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        Me.spPageSettings.Location = New System.Drawing.Point(72, 69)
        Me.spPageSettings.Name = "spPageSettings"
        Me.spPageSettings.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.spPageSettings.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.spPageSettings_Sheet1})
        Me.spPageSettings.Size = New System.Drawing.Size(570, 100)
        Me.spPageSettings.TabIndex = 2
        Me.spPageSettings.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        '
        'spPageSettings_Sheet1
        '
        Me.spPageSettings_Sheet1.Reset()
        Me.spPageSettings_Sheet1.SheetName = "Sheet1"
        Me.spPageSettings_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.spPageSettings_Sheet1.ColumnCount = 4
        Me.spPageSettings_Sheet1.RowCount = 4
        Me.spPageSettings_Sheet1.Cells.Get(0, 0).Border = LineBorder6
        Me.spPageSettings_Sheet1.Cells.Get(0, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.spPageSettings_Sheet1.Cells.Get(0, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.spPageSettings_Sheet1.Cells.Get(0, 0).Value = "Paper Kind"
        NumberCellType1.DecimalPlaces = 2
        NumberCellType1.MinimumValue = 0
        Me.spPageSettings_Sheet1.Cells.Get(0, 1).CellType = NumberCellType1
        Me.spPageSettings_Sheet1.Cells.Get(0, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.spPageSettings_Sheet1.Cells.Get(0, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.spPageSettings_Sheet1.Cells.Get(0, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spPageSettings_Sheet1.Cells.Get(0, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.spPageSettings_Sheet1.Cells.Get(0, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.spPageSettings_Sheet1.Cells.Get(0, 2).Value = "Top Margin"
        Me.spPageSettings_Sheet1.Cells.Get(0, 3).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.spPageSettings_Sheet1.Cells.Get(0, 3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.spPageSettings_Sheet1.Cells.Get(0, 3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.spPageSettings_Sheet1.Cells.Get(1, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.spPageSettings_Sheet1.Cells.Get(1, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.spPageSettings_Sheet1.Cells.Get(1, 0).Value = "Paper Height"
        NumberCellType2.DecimalPlaces = 2
        NumberCellType2.MinimumValue = 0
        Me.spPageSettings_Sheet1.Cells.Get(1, 1).CellType = NumberCellType2
        Me.spPageSettings_Sheet1.Cells.Get(1, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.spPageSettings_Sheet1.Cells.Get(1, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
        Me.spPageSettings_Sheet1.Cells.Get(1, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spPageSettings_Sheet1.Cells.Get(1, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.spPageSettings_Sheet1.Cells.Get(1, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.spPageSettings_Sheet1.Cells.Get(1, 2).Value = "Bottom Margin"
        Me.spPageSettings_Sheet1.Cells.Get(1, 3).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.spPageSettings_Sheet1.Cells.Get(1, 3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.spPageSettings_Sheet1.Cells.Get(1, 3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.spPageSettings_Sheet1.Cells.Get(2, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.spPageSettings_Sheet1.Cells.Get(2, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.spPageSettings_Sheet1.Cells.Get(2, 0).Value = "Paper Width"
        NumberCellType3.DecimalPlaces = 2
        NumberCellType3.MinimumValue = 0
        Me.spPageSettings_Sheet1.Cells.Get(2, 1).CellType = NumberCellType3
        Me.spPageSettings_Sheet1.Cells.Get(2, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.spPageSettings_Sheet1.Cells.Get(2, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
        Me.spPageSettings_Sheet1.Cells.Get(2, 1).Value = ""
        Me.spPageSettings_Sheet1.Cells.Get(2, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spPageSettings_Sheet1.Cells.Get(2, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.spPageSettings_Sheet1.Cells.Get(2, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.spPageSettings_Sheet1.Cells.Get(2, 2).Value = "Left Margin"
        Me.spPageSettings_Sheet1.Cells.Get(2, 3).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.spPageSettings_Sheet1.Cells.Get(2, 3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.spPageSettings_Sheet1.Cells.Get(2, 3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.spPageSettings_Sheet1.Cells.Get(3, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.spPageSettings_Sheet1.Cells.Get(3, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.spPageSettings_Sheet1.Cells.Get(3, 0).Value = "Print Orientation"
        ComboBoxCellType1.ButtonAlign = FarPoint.Win.ButtonAlign.Right
        ComboBoxCellType1.EditorValue = FarPoint.Win.Spread.CellType.EditorValue.ItemData
        ComboBoxCellType1.ItemData = New String() {"0", "1"}
        ComboBoxCellType1.Items = New String() {"Portrait", "Landscape"}
        Me.spPageSettings_Sheet1.Cells.Get(3, 1).CellType = ComboBoxCellType1
        Me.spPageSettings_Sheet1.Cells.Get(3, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.spPageSettings_Sheet1.Cells.Get(3, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.spPageSettings_Sheet1.Cells.Get(3, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spPageSettings_Sheet1.Cells.Get(3, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.spPageSettings_Sheet1.Cells.Get(3, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.spPageSettings_Sheet1.Cells.Get(3, 2).Value = "Right Margin"
        Me.spPageSettings_Sheet1.Cells.Get(3, 3).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.spPageSettings_Sheet1.Cells.Get(3, 3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.spPageSettings_Sheet1.Cells.Get(3, 3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.spPageSettings_Sheet1.ColumnHeader.AutoText = FarPoint.Win.Spread.HeaderAutoText.Blank
        Me.spPageSettings_Sheet1.ColumnHeader.Cells.Get(0, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.spPageSettings_Sheet1.ColumnHeader.Cells.Get(0, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.spPageSettings_Sheet1.ColumnHeader.Cells.Get(0, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.spPageSettings_Sheet1.ColumnHeader.Cells.Get(0, 3).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.spPageSettings_Sheet1.ColumnHeader.DefaultStyle.BackColor = System.Drawing.Color.Silver
        Me.spPageSettings_Sheet1.ColumnHeader.DefaultStyle.Locked = False
        Me.spPageSettings_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.spPageSettings_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.spPageSettings_Sheet1.ColumnHeader.Rows.Get(0).Height = 25.0!
        Me.spPageSettings_Sheet1.ColumnHeader.Visible = False
        Me.spPageSettings_Sheet1.Columns.Get(0).Border = LineBorder2
        Me.spPageSettings_Sheet1.Columns.Get(0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.spPageSettings_Sheet1.Columns.Get(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.spPageSettings_Sheet1.Columns.Get(0).Locked = True
        Me.spPageSettings_Sheet1.Columns.Get(0).TabStop = False
        Me.spPageSettings_Sheet1.Columns.Get(0).Width = 141.0!
        Me.spPageSettings_Sheet1.Columns.Get(1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.spPageSettings_Sheet1.Columns.Get(1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.spPageSettings_Sheet1.Columns.Get(1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spPageSettings_Sheet1.Columns.Get(1).Width = 146.0!
        Me.spPageSettings_Sheet1.Columns.Get(2).CellType = GeneralCellType1
        Me.spPageSettings_Sheet1.Columns.Get(2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.spPageSettings_Sheet1.Columns.Get(2).Locked = True
        Me.spPageSettings_Sheet1.Columns.Get(2).TabStop = False
        Me.spPageSettings_Sheet1.Columns.Get(2).Width = 148.0!
        NumberCellType4.DecimalPlaces = 2
        NumberCellType4.MaximumValue = 10000000
        NumberCellType4.MinimumValue = 0
        Me.spPageSettings_Sheet1.Columns.Get(3).CellType = NumberCellType4
        Me.spPageSettings_Sheet1.Columns.Get(3).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.spPageSettings_Sheet1.Columns.Get(3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
        Me.spPageSettings_Sheet1.Columns.Get(3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spPageSettings_Sheet1.Columns.Get(3).Width = 135.0!
        Me.spPageSettings_Sheet1.RowHeader.Columns.Default.Resizable = False
        Me.spPageSettings_Sheet1.RowHeader.Columns.Get(0).Width = 30.0!
        Me.spPageSettings_Sheet1.RowHeader.DefaultStyle.BackColor = System.Drawing.Color.LightSteelBlue
        Me.spPageSettings_Sheet1.RowHeader.DefaultStyle.Locked = False
        Me.spPageSettings_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.spPageSettings_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.spPageSettings_Sheet1.RowHeader.Visible = False
        Me.spPageSettings_Sheet1.Rows.Default.Height = 25.0!
        Me.spPageSettings_Sheet1.Rows.Get(0).Border = LineBorder4
        Me.spPageSettings_Sheet1.Rows.Get(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.spPageSettings_Sheet1.Rows.Get(0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spPageSettings_Sheet1.Rows.Get(1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.spPageSettings_Sheet1.Rows.Get(1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spPageSettings_Sheet1.Rows.Get(2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.spPageSettings_Sheet1.Rows.Get(2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spPageSettings_Sheet1.Rows.Get(3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spPageSettings_Sheet1.SheetCornerStyle.BackColor = System.Drawing.Color.Silver
        Me.spPageSettings_Sheet1.SheetCornerStyle.Locked = False
        Me.spPageSettings_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.spPageSettings_Sheet1.SheetCornerStyle.Parent = "HeaderDefault"
        Me.spPageSettings_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'PrintPreviewDialog1
        '
        Me.PrintPreviewDialog1.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.ClientSize = New System.Drawing.Size(400, 300)
        Me.PrintPreviewDialog1.Enabled = True
        Me.PrintPreviewDialog1.Icon = CType(resources.GetObject("PrintPreviewDialog1.Icon"), System.Drawing.Icon)
        Me.PrintPreviewDialog1.Name = "PrintPreviewDialog1"
        Me.PrintPreviewDialog1.Visible = False
        '
        'SpModule
        '
        Me.SpModule.AccessibleDescription = "SpModule, Sheet1, Row 0, Column 0, Report Name"
        Me.SpModule.BackColor = System.Drawing.Color.Transparent
        Me.SpModule.BorderCollapse = FarPoint.Win.Spread.BorderCollapse.Collapse
        Me.SpModule.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.SpModule.EditModeReplace = True
        Me.SpModule.FocusRenderer = New FarPoint.Win.Spread.CustomFocusIndicatorRenderer(CType(resources.GetObject("SpModule.FocusRenderer"), System.Drawing.Bitmap), 1)
        Me.SpModule.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SpModule.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        Me.SpModule.Location = New System.Drawing.Point(6, 79)
        Me.SpModule.Name = "SpModule"
        Me.SpModule.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SpModule.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.SpModule_Sheet1})
        Me.SpModule.Size = New System.Drawing.Size(434, 50)
        Me.SpModule.TabIndex = 1
        Me.SpModule.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        '
        'SpModule_Sheet1
        '
        Me.SpModule_Sheet1.Reset()
        Me.SpModule_Sheet1.SheetName = "Sheet1"
        Me.SpModule_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.SpModule_Sheet1.ColumnCount = 2
        Me.SpModule_Sheet1.RowCount = 2
        Me.SpModule_Sheet1.Cells.Get(0, 0).Border = LineBorder5
        Me.SpModule_Sheet1.Cells.Get(0, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SpModule_Sheet1.Cells.Get(0, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.SpModule_Sheet1.Cells.Get(0, 0).Value = "Report Name"
        Me.SpModule_Sheet1.Cells.Get(0, 1).CellType = TextCellType1
        Me.SpModule_Sheet1.Cells.Get(0, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SpModule_Sheet1.Cells.Get(0, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.SpModule_Sheet1.Cells.Get(0, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.SpModule_Sheet1.Cells.Get(1, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.SpModule_Sheet1.Cells.Get(1, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.SpModule_Sheet1.Cells.Get(1, 0).Value = "Setting Name"
        ComboBoxCellType2.ButtonAlign = FarPoint.Win.ButtonAlign.Right
        Me.SpModule_Sheet1.Cells.Get(1, 1).CellType = ComboBoxCellType2
        Me.SpModule_Sheet1.Cells.Get(1, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.SpModule_Sheet1.Cells.Get(1, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.SpModule_Sheet1.Cells.Get(1, 1).Value = ""
        Me.SpModule_Sheet1.Cells.Get(1, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.SpModule_Sheet1.ColumnHeader.AutoText = FarPoint.Win.Spread.HeaderAutoText.Blank
        Me.SpModule_Sheet1.ColumnHeader.Cells.Get(0, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SpModule_Sheet1.ColumnHeader.Cells.Get(0, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SpModule_Sheet1.ColumnHeader.DefaultStyle.BackColor = System.Drawing.Color.Silver
        Me.SpModule_Sheet1.ColumnHeader.DefaultStyle.Locked = False
        Me.SpModule_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.SpModule_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.SpModule_Sheet1.ColumnHeader.Rows.Get(0).Height = 25.0!
        Me.SpModule_Sheet1.ColumnHeader.Visible = False
        Me.SpModule_Sheet1.Columns.Get(0).Border = LineBorder1
        Me.SpModule_Sheet1.Columns.Get(0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.SpModule_Sheet1.Columns.Get(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.SpModule_Sheet1.Columns.Get(0).Locked = False
        Me.SpModule_Sheet1.Columns.Get(0).TabStop = False
        Me.SpModule_Sheet1.Columns.Get(0).Width = 141.0!
        Me.SpModule_Sheet1.Columns.Get(1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SpModule_Sheet1.Columns.Get(1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.SpModule_Sheet1.Columns.Get(1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.SpModule_Sheet1.Columns.Get(1).Width = 293.0!
        Me.SpModule_Sheet1.RowHeader.Columns.Default.Resizable = False
        Me.SpModule_Sheet1.RowHeader.Columns.Get(0).Width = 30.0!
        Me.SpModule_Sheet1.RowHeader.DefaultStyle.BackColor = System.Drawing.Color.LightSteelBlue
        Me.SpModule_Sheet1.RowHeader.DefaultStyle.Locked = False
        Me.SpModule_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.SpModule_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.SpModule_Sheet1.RowHeader.Visible = False
        Me.SpModule_Sheet1.Rows.Default.Height = 25.0!
        Me.SpModule_Sheet1.Rows.Get(0).Border = LineBorder3
        Me.SpModule_Sheet1.Rows.Get(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.SpModule_Sheet1.Rows.Get(0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.SpModule_Sheet1.SheetCornerStyle.BackColor = System.Drawing.Color.Silver
        Me.SpModule_Sheet1.SheetCornerStyle.Locked = False
        Me.SpModule_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.SpModule_Sheet1.SheetCornerStyle.Parent = "HeaderDefault"
        Me.SpModule_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        '_lblMeasure
        '
        Me._lblMeasure.Appearance.Font = New System.Drawing.Font("Arial Black", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblMeasure.Appearance.Options.UseFont = True
        Me._lblMeasure.Location = New System.Drawing.Point(369, 28)
        Me._lblMeasure.Name = "_lblMeasure"
        Me._lblMeasure.Size = New System.Drawing.Size(270, 23)
        Me._lblMeasure.TabIndex = 56
        Me._lblMeasure.Text = "(Measurements    In  -   Inches)"
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList2.Images.SetKeyName(0, "")
        Me.ImageList2.Images.SetKeyName(1, "")
        Me.ImageList2.Images.SetKeyName(2, "")
        Me.ImageList2.Images.SetKeyName(3, "")
        Me.ImageList2.Images.SetKeyName(4, "Export.ico")
        Me.ImageList2.Images.SetKeyName(5, "Import.ico")
        Me.ImageList2.Images.SetKeyName(6, "delete.gif")
        '
        'TabControl1
        '
        Me.TabControl1.Location = New System.Drawing.Point(0, 135)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedTabPage = Me.XtraTabPage1
        Me.TabControl1.Size = New System.Drawing.Size(1026, 515)
        Me.TabControl1.TabIndex = 59
        Me.TabControl1.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.XtraTabPage1, Me.XtraTabPage3, Me.XtraTabPage4, Me.XtraTabPage2, Me.XtraTabPage5})
        '
        'XtraTabPage1
        '
        Me.XtraTabPage1.Controls.Add(Me.LblRollMessage)
        Me.XtraTabPage1.Controls.Add(Me.spPageSettings)
        Me.XtraTabPage1.Controls.Add(Me._lblMeasure)
        Me.XtraTabPage1.Name = "XtraTabPage1"
        Me.XtraTabPage1.Size = New System.Drawing.Size(1017, 484)
        Me.XtraTabPage1.Text = "&Page Settings"
        '
        'LblRollMessage
        '
        Me.LblRollMessage.Appearance.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblRollMessage.Appearance.Options.UseFont = True
        Me.LblRollMessage.Location = New System.Drawing.Point(74, 49)
        Me.LblRollMessage.Name = "LblRollMessage"
        Me.LblRollMessage.Size = New System.Drawing.Size(210, 14)
        Me.LblRollMessage.TabIndex = 59
        Me.LblRollMessage.Text = "(Paper Height : 0  ----> RollPaper)"
        '
        'XtraTabPage3
        '
        Me.XtraTabPage3.Controls.Add(Me.SpFooterMessage)
        Me.XtraTabPage3.Controls.Add(Me.SpHeaderMessage)
        Me.XtraTabPage3.Name = "XtraTabPage3"
        Me.XtraTabPage3.Size = New System.Drawing.Size(1017, 484)
        Me.XtraTabPage3.Text = "&Messages"
        '
        'SpFooterMessage
        '
        Me.SpFooterMessage.AccessibleDescription = "FpSpread2, Sheet1, Row 0, Column 0, "
        Me.SpFooterMessage.AllowRowMove = True
        Me.SpFooterMessage.BackColor = System.Drawing.Color.Transparent
        Me.SpFooterMessage.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.SpFooterMessage.ButtonDrawMode = FarPoint.Win.Spread.ButtonDrawModes.CurrentCell
        Me.SpFooterMessage.EditModeReplace = True
        Me.SpFooterMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SpFooterMessage.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        Me.SpFooterMessage.Location = New System.Drawing.Point(105, 216)
        Me.SpFooterMessage.Name = "SpFooterMessage"
        Me.SpFooterMessage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SpFooterMessage.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.SpFooterMessage_Sheet1})
        Me.SpFooterMessage.Size = New System.Drawing.Size(808, 107)
        Me.SpFooterMessage.TabIndex = 6
        Me.SpFooterMessage.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        '
        'SpFooterMessage_Sheet1
        '
        Me.SpFooterMessage_Sheet1.Reset()
        Me.SpFooterMessage_Sheet1.SheetName = "Sheet1"
        Me.SpFooterMessage_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.SpFooterMessage_Sheet1.ColumnCount = 1
        Me.SpFooterMessage_Sheet1.RowCount = 3
        Me.SpFooterMessage_Sheet1.ColumnHeader.AutoText = FarPoint.Win.Spread.HeaderAutoText.Blank
        Me.SpFooterMessage_Sheet1.ColumnHeader.Cells.Get(0, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SpFooterMessage_Sheet1.ColumnHeader.Cells.Get(0, 0).Value = "Footer Messages"
        Me.SpFooterMessage_Sheet1.ColumnHeader.DefaultStyle.BackColor = System.Drawing.Color.Silver
        Me.SpFooterMessage_Sheet1.ColumnHeader.DefaultStyle.Locked = False
        Me.SpFooterMessage_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.SpFooterMessage_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.SpFooterMessage_Sheet1.ColumnHeader.Rows.Get(0).Height = 32.0!
        Me.SpFooterMessage_Sheet1.Columns.Get(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.SpFooterMessage_Sheet1.Columns.Get(0).Label = "Footer Messages"
        Me.SpFooterMessage_Sheet1.Columns.Get(0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.SpFooterMessage_Sheet1.Columns.Get(0).Width = 778.0!
        Me.SpFooterMessage_Sheet1.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SpFooterMessage_Sheet1.DefaultStyle.Locked = False
        Me.SpFooterMessage_Sheet1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.SpFooterMessage_Sheet1.DefaultStyle.Parent = "DataAreaDefault"
        Me.SpFooterMessage_Sheet1.LockBackColor = System.Drawing.Color.FromArgb(224, 224, 224)
        Me.SpFooterMessage_Sheet1.RowHeader.Cells.Get(0, 0).Locked = False
        Me.SpFooterMessage_Sheet1.RowHeader.Columns.Default.Resizable = False
        Me.SpFooterMessage_Sheet1.RowHeader.Columns.Get(0).Width = 30.0!
        Me.SpFooterMessage_Sheet1.RowHeader.DefaultStyle.BackColor = System.Drawing.Color.LightSteelBlue
        Me.SpFooterMessage_Sheet1.RowHeader.DefaultStyle.Locked = False
        Me.SpFooterMessage_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.SpFooterMessage_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.SpFooterMessage_Sheet1.Rows.Default.Height = 25.0!
        Me.SpFooterMessage_Sheet1.Rows.Get(0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.SpFooterMessage_Sheet1.Rows.Get(1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.SpFooterMessage_Sheet1.Rows.Get(2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.SpFooterMessage_Sheet1.SheetCornerStyle.BackColor = System.Drawing.Color.Silver
        Me.SpFooterMessage_Sheet1.SheetCornerStyle.Locked = False
        Me.SpFooterMessage_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.SpFooterMessage_Sheet1.SheetCornerStyle.Parent = "HeaderDefault"
        Me.SpFooterMessage_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'SpHeaderMessage
        '
        Me.SpHeaderMessage.AccessibleDescription = "FpSpread1, Sheet1, Row 0, Column 0, 1"
        Me.SpHeaderMessage.AllowRowMove = True
        Me.SpHeaderMessage.BackColor = System.Drawing.Color.Transparent
        Me.SpHeaderMessage.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.SpHeaderMessage.ButtonDrawMode = FarPoint.Win.Spread.ButtonDrawModes.CurrentCell
        Me.SpHeaderMessage.EditModeReplace = True
        Me.SpHeaderMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SpHeaderMessage.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        Me.SpHeaderMessage.Location = New System.Drawing.Point(105, 62)
        Me.SpHeaderMessage.Name = "SpHeaderMessage"
        Me.SpHeaderMessage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SpHeaderMessage.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.SpHeaderMessage_Sheet1})
        Me.SpHeaderMessage.Size = New System.Drawing.Size(805, 107)
        Me.SpHeaderMessage.TabIndex = 5
        Me.SpHeaderMessage.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        '
        'SpHeaderMessage_Sheet1
        '
        Me.SpHeaderMessage_Sheet1.Reset()
        Me.SpHeaderMessage_Sheet1.SheetName = "Sheet1"
        Me.SpHeaderMessage_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.SpHeaderMessage_Sheet1.ColumnCount = 1
        Me.SpHeaderMessage_Sheet1.RowCount = 3
        Me.SpHeaderMessage_Sheet1.ColumnHeader.AutoText = FarPoint.Win.Spread.HeaderAutoText.Blank
        Me.SpHeaderMessage_Sheet1.ColumnHeader.Cells.Get(0, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SpHeaderMessage_Sheet1.ColumnHeader.Cells.Get(0, 0).Value = "Header Messages"
        Me.SpHeaderMessage_Sheet1.ColumnHeader.DefaultStyle.BackColor = System.Drawing.Color.Silver
        Me.SpHeaderMessage_Sheet1.ColumnHeader.DefaultStyle.Locked = False
        Me.SpHeaderMessage_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.SpHeaderMessage_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.SpHeaderMessage_Sheet1.ColumnHeader.Rows.Get(0).Height = 32.0!
        Me.SpHeaderMessage_Sheet1.Columns.Get(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.SpHeaderMessage_Sheet1.Columns.Get(0).Label = "Header Messages"
        Me.SpHeaderMessage_Sheet1.Columns.Get(0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.SpHeaderMessage_Sheet1.Columns.Get(0).Width = 775.0!
        Me.SpHeaderMessage_Sheet1.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SpHeaderMessage_Sheet1.DefaultStyle.Locked = False
        Me.SpHeaderMessage_Sheet1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.SpHeaderMessage_Sheet1.DefaultStyle.Parent = "DataAreaDefault"
        Me.SpHeaderMessage_Sheet1.LockBackColor = System.Drawing.Color.FromArgb(224, 224, 224)
        Me.SpHeaderMessage_Sheet1.RowHeader.Cells.Get(0, 0).Locked = False
        Me.SpHeaderMessage_Sheet1.RowHeader.Columns.Default.Resizable = False
        Me.SpHeaderMessage_Sheet1.RowHeader.Columns.Get(0).Width = 30.0!
        Me.SpHeaderMessage_Sheet1.RowHeader.DefaultStyle.BackColor = System.Drawing.Color.LightSteelBlue
        Me.SpHeaderMessage_Sheet1.RowHeader.DefaultStyle.Locked = False
        Me.SpHeaderMessage_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.SpHeaderMessage_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.SpHeaderMessage_Sheet1.Rows.Default.Height = 25.0!
        Me.SpHeaderMessage_Sheet1.Rows.Get(0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.SpHeaderMessage_Sheet1.Rows.Get(1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.SpHeaderMessage_Sheet1.Rows.Get(2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.SpHeaderMessage_Sheet1.SheetCornerStyle.BackColor = System.Drawing.Color.Silver
        Me.SpHeaderMessage_Sheet1.SheetCornerStyle.Locked = False
        Me.SpHeaderMessage_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.SpHeaderMessage_Sheet1.SheetCornerStyle.Parent = "HeaderDefault"
        Me.SpHeaderMessage_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'XtraTabPage4
        '
        Me.XtraTabPage4.Controls.Add(Me.SpImport)
        Me.XtraTabPage4.Name = "XtraTabPage4"
        Me.XtraTabPage4.Size = New System.Drawing.Size(1017, 484)
        Me.XtraTabPage4.Text = "Import"
        '
        'SpImport
        '
        Me.SpImport.AccessibleDescription = "FpSpread1, Sheet1, Row 0, Column 0, File 1"
        Me.SpImport.AllowRowMove = True
        Me.SpImport.BackColor = System.Drawing.Color.Transparent
        Me.SpImport.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SpImport.EditModeReplace = True
        Me.SpImport.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SpImport.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        Me.SpImport.Location = New System.Drawing.Point(307, 143)
        Me.SpImport.Name = "SpImport"
        Me.SpImport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SpImport.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.SpImport_Sheet1})
        Me.SpImport.Size = New System.Drawing.Size(467, 153)
        Me.SpImport.TabIndex = 5
        Me.SpImport.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        '
        'SpImport_Sheet1
        '
        Me.SpImport_Sheet1.Reset()
        Me.SpImport_Sheet1.SheetName = "Sheet1"
        Me.SpImport_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.SpImport_Sheet1.ColumnCount = 2
        Me.SpImport_Sheet1.RowCount = 6
        ButtonCellType1.ButtonColor2 = System.Drawing.SystemColors.ButtonFace
        ButtonCellType1.Text = "Select Folder"
        Me.SpImport_Sheet1.Cells.Get(0, 0).CellType = ButtonCellType1
        Me.SpImport_Sheet1.Cells.Get(0, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.SpImport_Sheet1.Cells.Get(0, 0).RowSpan = 2
        Me.SpImport_Sheet1.Cells.Get(0, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.SpImport_Sheet1.Cells.Get(0, 1).Locked = True
        ButtonCellType2.ButtonColor2 = System.Drawing.SystemColors.ButtonFace
        ButtonCellType2.Text = "File 2"
        Me.SpImport_Sheet1.Cells.Get(1, 0).CellType = ButtonCellType2
        Me.SpImport_Sheet1.Cells.Get(1, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.SpImport_Sheet1.Cells.Get(1, 0).Value = "File 2"
        Me.SpImport_Sheet1.Cells.Get(1, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.SpImport_Sheet1.Cells.Get(1, 1).Locked = True
        Me.SpImport_Sheet1.Cells.Get(2, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.SpImport_Sheet1.Cells.Get(2, 0).Locked = False
        Me.SpImport_Sheet1.Cells.Get(2, 0).Value = "Module Name"
        Me.SpImport_Sheet1.Cells.Get(2, 1).CellType = TextCellType2
        Me.SpImport_Sheet1.Cells.Get(3, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.SpImport_Sheet1.Cells.Get(3, 0).Locked = False
        Me.SpImport_Sheet1.Cells.Get(3, 0).Value = "Setting Name"
        Me.SpImport_Sheet1.Cells.Get(3, 1).CellType = TextCellType3
        Me.SpImport_Sheet1.Cells.Get(4, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.SpImport_Sheet1.Cells.Get(4, 0).Locked = False
        Me.SpImport_Sheet1.Cells.Get(4, 0).Value = "Save As"
        Me.SpImport_Sheet1.Cells.Get(4, 1).CellType = TextCellType4
        ButtonCellType3.ButtonColor2 = System.Drawing.SystemColors.ButtonFace
        ButtonCellType3.Text = "Import"
        Me.SpImport_Sheet1.Cells.Get(5, 0).CellType = ButtonCellType3
        Me.SpImport_Sheet1.Cells.Get(5, 0).ColumnSpan = 2
        Me.SpImport_Sheet1.Cells.Get(5, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.SpImport_Sheet1.Cells.Get(5, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.SpImport_Sheet1.ColumnHeader.AutoText = FarPoint.Win.Spread.HeaderAutoText.Blank
        Me.SpImport_Sheet1.ColumnHeader.Cells.Get(0, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SpImport_Sheet1.ColumnHeader.Cells.Get(0, 0).Value = "Section Heading"
        Me.SpImport_Sheet1.ColumnHeader.Cells.Get(0, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SpImport_Sheet1.ColumnHeader.Cells.Get(0, 1).Value = "Don't Print"
        Me.SpImport_Sheet1.ColumnHeader.DefaultStyle.BackColor = System.Drawing.Color.Silver
        Me.SpImport_Sheet1.ColumnHeader.DefaultStyle.Locked = False
        Me.SpImport_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.SpImport_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.SpImport_Sheet1.ColumnHeader.Rows.Get(0).Height = 40.0!
        Me.SpImport_Sheet1.ColumnHeader.Visible = False
        Me.SpImport_Sheet1.Columns.Get(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.SpImport_Sheet1.Columns.Get(0).Label = "Section Heading"
        Me.SpImport_Sheet1.Columns.Get(0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.SpImport_Sheet1.Columns.Get(0).Width = 136.0!
        Me.SpImport_Sheet1.Columns.Get(1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.SpImport_Sheet1.Columns.Get(1).Label = "Don't Print"
        Me.SpImport_Sheet1.Columns.Get(1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.SpImport_Sheet1.Columns.Get(1).Width = 328.0!
        Me.SpImport_Sheet1.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SpImport_Sheet1.DefaultStyle.Locked = False
        Me.SpImport_Sheet1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.SpImport_Sheet1.DefaultStyle.Parent = "DataAreaDefault"
        Me.SpImport_Sheet1.RowHeader.Cells.Get(0, 0).Locked = False
        Me.SpImport_Sheet1.RowHeader.Columns.Default.Resizable = False
        Me.SpImport_Sheet1.RowHeader.Columns.Get(0).Width = 30.0!
        Me.SpImport_Sheet1.RowHeader.DefaultStyle.BackColor = System.Drawing.Color.LightSteelBlue
        Me.SpImport_Sheet1.RowHeader.DefaultStyle.Locked = False
        Me.SpImport_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.SpImport_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.SpImport_Sheet1.RowHeader.Visible = False
        Me.SpImport_Sheet1.Rows.Default.Height = 25.0!
        Me.SpImport_Sheet1.Rows.Get(0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.SpImport_Sheet1.Rows.Get(1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.SpImport_Sheet1.Rows.Get(2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.SpImport_Sheet1.Rows.Get(3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.SpImport_Sheet1.Rows.Get(4).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.SpImport_Sheet1.SheetCornerStyle.BackColor = System.Drawing.Color.Silver
        Me.SpImport_Sheet1.SheetCornerStyle.Locked = False
        Me.SpImport_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.SpImport_Sheet1.SheetCornerStyle.Parent = "HeaderDefault"
        Me.SpImport_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'XtraTabPage2
        '
        Me.XtraTabPage2.Controls.Add(Me.spOrderOfDetailSec)
        Me.XtraTabPage2.Name = "XtraTabPage2"
        Me.XtraTabPage2.PageVisible = False
        Me.XtraTabPage2.Size = New System.Drawing.Size(1017, 484)
        Me.XtraTabPage2.Text = "&Sections"
        '
        'spOrderOfDetailSec
        '
        Me.spOrderOfDetailSec.AccessibleDescription = "spOrderOfDetailSec, Sheet1, Row 0, Column 0, 1"
        Me.spOrderOfDetailSec.AllowRowMove = True
        Me.spOrderOfDetailSec.BackColor = System.Drawing.Color.Transparent
        Me.spOrderOfDetailSec.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.spOrderOfDetailSec.ButtonDrawMode = FarPoint.Win.Spread.ButtonDrawModes.CurrentCell
        Me.spOrderOfDetailSec.EditModeReplace = True
        Me.spOrderOfDetailSec.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.spOrderOfDetailSec.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        Me.spOrderOfDetailSec.Location = New System.Drawing.Point(60, 87)
        Me.spOrderOfDetailSec.Name = "spOrderOfDetailSec"
        Me.spOrderOfDetailSec.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.spOrderOfDetailSec.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.spOrderOfDetailSec_Sheet1})
        Me.spOrderOfDetailSec.Size = New System.Drawing.Size(885, 216)
        Me.spOrderOfDetailSec.TabIndex = 4
        Me.spOrderOfDetailSec.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        '
        'spOrderOfDetailSec_Sheet1
        '
        Me.spOrderOfDetailSec_Sheet1.Reset()
        Me.spOrderOfDetailSec_Sheet1.SheetName = "Sheet1"
        Me.spOrderOfDetailSec_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.spOrderOfDetailSec_Sheet1.ColumnCount = 4
        Me.spOrderOfDetailSec_Sheet1.RowCount = 7
        Me.spOrderOfDetailSec_Sheet1.Cells.Get(0, 0).ParseFormatInfo = CType(CultureInfo1.NumberFormat.Clone, System.Globalization.NumberFormatInfo)
        CType(Me.spOrderOfDetailSec_Sheet1.Cells.Get(0, 0).ParseFormatInfo, System.Globalization.NumberFormatInfo).NumberDecimalDigits = 0
        CType(Me.spOrderOfDetailSec_Sheet1.Cells.Get(0, 0).ParseFormatInfo, System.Globalization.NumberFormatInfo).NumberGroupSizes = New Integer() {0}
        Me.spOrderOfDetailSec_Sheet1.Cells.Get(0, 0).ParseFormatString = "n"
        Me.spOrderOfDetailSec_Sheet1.Cells.Get(0, 0).Value = 1
        Me.spOrderOfDetailSec_Sheet1.Cells.Get(0, 1).Value = "Sold Items"
        Me.spOrderOfDetailSec_Sheet1.Cells.Get(1, 0).ParseFormatInfo = CType(CultureInfo1.NumberFormat.Clone, System.Globalization.NumberFormatInfo)
        CType(Me.spOrderOfDetailSec_Sheet1.Cells.Get(1, 0).ParseFormatInfo, System.Globalization.NumberFormatInfo).NumberDecimalDigits = 0
        CType(Me.spOrderOfDetailSec_Sheet1.Cells.Get(1, 0).ParseFormatInfo, System.Globalization.NumberFormatInfo).NumberGroupSizes = New Integer() {0}
        Me.spOrderOfDetailSec_Sheet1.Cells.Get(1, 0).ParseFormatString = "n"
        Me.spOrderOfDetailSec_Sheet1.Cells.Get(1, 0).Value = 2
        Me.spOrderOfDetailSec_Sheet1.Cells.Get(1, 1).Value = "Returns Adjustments"
        Me.spOrderOfDetailSec_Sheet1.Cells.Get(2, 0).ParseFormatInfo = CType(CultureInfo1.NumberFormat.Clone, System.Globalization.NumberFormatInfo)
        CType(Me.spOrderOfDetailSec_Sheet1.Cells.Get(2, 0).ParseFormatInfo, System.Globalization.NumberFormatInfo).NumberDecimalDigits = 0
        CType(Me.spOrderOfDetailSec_Sheet1.Cells.Get(2, 0).ParseFormatInfo, System.Globalization.NumberFormatInfo).NumberGroupSizes = New Integer() {0}
        Me.spOrderOfDetailSec_Sheet1.Cells.Get(2, 0).ParseFormatString = "n"
        Me.spOrderOfDetailSec_Sheet1.Cells.Get(2, 0).Value = 3
        Me.spOrderOfDetailSec_Sheet1.Cells.Get(2, 1).Value = "Delivery Challan"
        Me.spOrderOfDetailSec_Sheet1.Cells.Get(3, 0).ParseFormatInfo = CType(CultureInfo1.NumberFormat.Clone, System.Globalization.NumberFormatInfo)
        CType(Me.spOrderOfDetailSec_Sheet1.Cells.Get(3, 0).ParseFormatInfo, System.Globalization.NumberFormatInfo).NumberDecimalDigits = 0
        CType(Me.spOrderOfDetailSec_Sheet1.Cells.Get(3, 0).ParseFormatInfo, System.Globalization.NumberFormatInfo).NumberGroupSizes = New Integer() {0}
        Me.spOrderOfDetailSec_Sheet1.Cells.Get(3, 0).ParseFormatString = "n"
        Me.spOrderOfDetailSec_Sheet1.Cells.Get(3, 0).Value = 4
        Me.spOrderOfDetailSec_Sheet1.Cells.Get(3, 1).Value = "Replacements"
        Me.spOrderOfDetailSec_Sheet1.Cells.Get(4, 0).ParseFormatInfo = CType(CultureInfo1.NumberFormat.Clone, System.Globalization.NumberFormatInfo)
        CType(Me.spOrderOfDetailSec_Sheet1.Cells.Get(4, 0).ParseFormatInfo, System.Globalization.NumberFormatInfo).NumberDecimalDigits = 0
        CType(Me.spOrderOfDetailSec_Sheet1.Cells.Get(4, 0).ParseFormatInfo, System.Globalization.NumberFormatInfo).NumberGroupSizes = New Integer() {0}
        Me.spOrderOfDetailSec_Sheet1.Cells.Get(4, 0).ParseFormatString = "n"
        Me.spOrderOfDetailSec_Sheet1.Cells.Get(4, 0).Value = 5
        Me.spOrderOfDetailSec_Sheet1.Cells.Get(4, 1).Value = "Pending Customer Ord"
        Me.spOrderOfDetailSec_Sheet1.Cells.Get(4, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spOrderOfDetailSec_Sheet1.Cells.Get(5, 0).ParseFormatInfo = CType(CultureInfo1.NumberFormat.Clone, System.Globalization.NumberFormatInfo)
        CType(Me.spOrderOfDetailSec_Sheet1.Cells.Get(5, 0).ParseFormatInfo, System.Globalization.NumberFormatInfo).NumberDecimalDigits = 0
        CType(Me.spOrderOfDetailSec_Sheet1.Cells.Get(5, 0).ParseFormatInfo, System.Globalization.NumberFormatInfo).NumberGroupSizes = New Integer() {0}
        Me.spOrderOfDetailSec_Sheet1.Cells.Get(5, 0).ParseFormatString = "n"
        Me.spOrderOfDetailSec_Sheet1.Cells.Get(5, 0).Value = 6
        Me.spOrderOfDetailSec_Sheet1.Cells.Get(5, 1).Value = "Expiry Note Adjustments"
        Me.spOrderOfDetailSec_Sheet1.Cells.Get(6, 0).ParseFormatInfo = CType(CultureInfo1.NumberFormat.Clone, System.Globalization.NumberFormatInfo)
        CType(Me.spOrderOfDetailSec_Sheet1.Cells.Get(6, 0).ParseFormatInfo, System.Globalization.NumberFormatInfo).NumberDecimalDigits = 0
        CType(Me.spOrderOfDetailSec_Sheet1.Cells.Get(6, 0).ParseFormatInfo, System.Globalization.NumberFormatInfo).NumberGroupSizes = New Integer() {0}
        Me.spOrderOfDetailSec_Sheet1.Cells.Get(6, 0).ParseFormatString = "n"
        Me.spOrderOfDetailSec_Sheet1.Cells.Get(6, 0).Value = 7
        Me.spOrderOfDetailSec_Sheet1.Cells.Get(6, 1).Value = "MRP-MRP Adjustments"
        Me.spOrderOfDetailSec_Sheet1.ColumnHeader.AutoText = FarPoint.Win.Spread.HeaderAutoText.Blank
        Me.spOrderOfDetailSec_Sheet1.ColumnHeader.Cells.Get(0, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.spOrderOfDetailSec_Sheet1.ColumnHeader.Cells.Get(0, 1).Value = "Order Of Detail Section"
        Me.spOrderOfDetailSec_Sheet1.ColumnHeader.Cells.Get(0, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.spOrderOfDetailSec_Sheet1.ColumnHeader.Cells.Get(0, 2).Value = "Section Heading"
        Me.spOrderOfDetailSec_Sheet1.ColumnHeader.Cells.Get(0, 3).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.spOrderOfDetailSec_Sheet1.ColumnHeader.Cells.Get(0, 3).Value = "Don't Print"
        Me.spOrderOfDetailSec_Sheet1.ColumnHeader.DefaultStyle.BackColor = System.Drawing.Color.Silver
        Me.spOrderOfDetailSec_Sheet1.ColumnHeader.DefaultStyle.Locked = False
        Me.spOrderOfDetailSec_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.spOrderOfDetailSec_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.spOrderOfDetailSec_Sheet1.ColumnHeader.Rows.Get(0).Height = 40.0!
        Me.spOrderOfDetailSec_Sheet1.Columns.Get(0).Visible = False
        Me.spOrderOfDetailSec_Sheet1.Columns.Get(0).Width = 35.0!
        Me.spOrderOfDetailSec_Sheet1.Columns.Get(1).Border = LineBorder7
        Me.spOrderOfDetailSec_Sheet1.Columns.Get(1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.spOrderOfDetailSec_Sheet1.Columns.Get(1).Label = "Order Of Detail Section"
        Me.spOrderOfDetailSec_Sheet1.Columns.Get(1).Locked = True
        Me.spOrderOfDetailSec_Sheet1.Columns.Get(1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spOrderOfDetailSec_Sheet1.Columns.Get(1).Width = 254.0!
        Me.spOrderOfDetailSec_Sheet1.Columns.Get(2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.spOrderOfDetailSec_Sheet1.Columns.Get(2).Label = "Section Heading"
        Me.spOrderOfDetailSec_Sheet1.Columns.Get(2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spOrderOfDetailSec_Sheet1.Columns.Get(2).Width = 513.0!
        Me.spOrderOfDetailSec_Sheet1.Columns.Get(3).CellType = CheckBoxCellType1
        Me.spOrderOfDetailSec_Sheet1.Columns.Get(3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.spOrderOfDetailSec_Sheet1.Columns.Get(3).Label = "Don't Print"
        Me.spOrderOfDetailSec_Sheet1.Columns.Get(3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spOrderOfDetailSec_Sheet1.Columns.Get(3).Width = 88.0!
        Me.spOrderOfDetailSec_Sheet1.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.spOrderOfDetailSec_Sheet1.DefaultStyle.Locked = False
        Me.spOrderOfDetailSec_Sheet1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.spOrderOfDetailSec_Sheet1.DefaultStyle.Parent = "DataAreaDefault"
        Me.spOrderOfDetailSec_Sheet1.LockBackColor = System.Drawing.Color.FromArgb(224, 224, 224)
        Me.spOrderOfDetailSec_Sheet1.RowHeader.Cells.Get(0, 0).Locked = False
        Me.spOrderOfDetailSec_Sheet1.RowHeader.Columns.Default.Resizable = False
        Me.spOrderOfDetailSec_Sheet1.RowHeader.Columns.Get(0).Width = 30.0!
        Me.spOrderOfDetailSec_Sheet1.RowHeader.DefaultStyle.BackColor = System.Drawing.Color.LightSteelBlue
        Me.spOrderOfDetailSec_Sheet1.RowHeader.DefaultStyle.Locked = False
        Me.spOrderOfDetailSec_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.spOrderOfDetailSec_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.spOrderOfDetailSec_Sheet1.Rows.Default.Height = 25.0!
        Me.spOrderOfDetailSec_Sheet1.Rows.Get(0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spOrderOfDetailSec_Sheet1.Rows.Get(1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spOrderOfDetailSec_Sheet1.Rows.Get(2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spOrderOfDetailSec_Sheet1.Rows.Get(3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spOrderOfDetailSec_Sheet1.Rows.Get(4).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spOrderOfDetailSec_Sheet1.Rows.Get(5).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spOrderOfDetailSec_Sheet1.Rows.Get(6).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spOrderOfDetailSec_Sheet1.SheetCornerStyle.BackColor = System.Drawing.Color.Silver
        Me.spOrderOfDetailSec_Sheet1.SheetCornerStyle.Locked = False
        Me.spOrderOfDetailSec_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.spOrderOfDetailSec_Sheet1.SheetCornerStyle.Parent = "HeaderDefault"
        Me.spOrderOfDetailSec_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'XtraTabPage5
        '
        Me.XtraTabPage5.Controls.Add(Me.lblmsg)
        Me.XtraTabPage5.Controls.Add(Me.lblgrpheader)
        Me.XtraTabPage5.Controls.Add(Me.sprGrp)
        Me.XtraTabPage5.Controls.Add(Me.sprImportDos)
        Me.XtraTabPage5.Name = "XtraTabPage5"
        Me.XtraTabPage5.Size = New System.Drawing.Size(1017, 484)
        Me.XtraTabPage5.Text = "Import From &Dos"
        '
        'lblgrpheader
        '
        Me.lblgrpheader.Appearance.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblgrpheader.Appearance.Options.UseFont = True
        Me.lblgrpheader.Location = New System.Drawing.Point(262, 172)
        Me.lblgrpheader.Name = "lblgrpheader"
        Me.lblgrpheader.Size = New System.Drawing.Size(119, 19)
        Me.lblgrpheader.TabIndex = 57
        Me.lblgrpheader.Text = "Sub Total Column"
        '
        'sprGrp
        '
        Me.sprGrp.AccessibleDescription = "sprGrp, Sheet1, Row 0, Column 0, "
        Me.sprGrp.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        Me.sprGrp.Location = New System.Drawing.Point(262, 194)
        Me.sprGrp.Name = "sprGrp"
        Me.sprGrp.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.sprGrp_Sheet1})
        Me.sprGrp.Size = New System.Drawing.Size(236, 124)
        Me.sprGrp.TabIndex = 7
        Me.sprGrp.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'sprGrp_Sheet1
        '
        Me.sprGrp_Sheet1.Reset()
        Me.sprGrp_Sheet1.SheetName = "Sheet1"
        Me.sprGrp_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.sprGrp_Sheet1.ColumnCount = 2
        Me.sprGrp_Sheet1.RowCount = 5
        Me.sprGrp_Sheet1.ColumnHeader.Cells.Get(0, 0).Value = "Select"
        Me.sprGrp_Sheet1.ColumnHeader.Cells.Get(0, 1).Value = "Column Name"
        Me.sprGrp_Sheet1.Columns.Get(0).CellType = TextCellType5
        Me.sprGrp_Sheet1.Columns.Get(0).Label = "Select"
        Me.sprGrp_Sheet1.Columns.Get(0).Width = 50.0!
        Me.sprGrp_Sheet1.Columns.Get(1).Label = "Column Name"
        Me.sprGrp_Sheet1.Columns.Get(1).Width = 147.0!
        Me.sprGrp_Sheet1.RowHeader.Columns.Default.Resizable = False
        Me.sprGrp_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'sprImportDos
        '
        Me.sprImportDos.AccessibleDescription = "sprImportDos, Sheet1, Row 0, Column 0, Setting Name"
        Me.sprImportDos.AllowRowMove = True
        Me.sprImportDos.BackColor = System.Drawing.Color.Transparent
        Me.sprImportDos.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.sprImportDos.EditModeReplace = True
        Me.sprImportDos.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sprImportDos.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        Me.sprImportDos.Location = New System.Drawing.Point(262, 70)
        Me.sprImportDos.Name = "sprImportDos"
        Me.sprImportDos.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.sprImportDos.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.sprImportDos_Sheet1})
        Me.sprImportDos.Size = New System.Drawing.Size(327, 78)
        Me.sprImportDos.TabIndex = 6
        Me.sprImportDos.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        '
        'sprImportDos_Sheet1
        '
        Me.sprImportDos_Sheet1.Reset()
        Me.sprImportDos_Sheet1.SheetName = "Sheet1"
        Me.sprImportDos_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.sprImportDos_Sheet1.ColumnCount = 2
        Me.sprImportDos_Sheet1.RowCount = 3
        Me.sprImportDos_Sheet1.Cells.Get(0, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.sprImportDos_Sheet1.Cells.Get(0, 0).Locked = False
        Me.sprImportDos_Sheet1.Cells.Get(0, 0).Value = "Setting Name"
        ComboBoxCellType3.ButtonAlign = FarPoint.Win.ButtonAlign.Right
        Me.sprImportDos_Sheet1.Cells.Get(0, 1).CellType = ComboBoxCellType3
        Me.sprImportDos_Sheet1.Cells.Get(1, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.sprImportDos_Sheet1.Cells.Get(1, 0).Locked = False
        Me.sprImportDos_Sheet1.Cells.Get(1, 0).Value = "Save As"
        Me.sprImportDos_Sheet1.Cells.Get(1, 1).CellType = TextCellType6
        ButtonCellType4.ButtonColor2 = System.Drawing.SystemColors.ButtonFace
        ButtonCellType4.Text = "Import"
        Me.sprImportDos_Sheet1.Cells.Get(2, 0).CellType = ButtonCellType4
        Me.sprImportDos_Sheet1.Cells.Get(2, 0).ColumnSpan = 2
        Me.sprImportDos_Sheet1.Cells.Get(2, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.sprImportDos_Sheet1.Cells.Get(2, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.sprImportDos_Sheet1.ColumnHeader.AutoText = FarPoint.Win.Spread.HeaderAutoText.Blank
        Me.sprImportDos_Sheet1.ColumnHeader.Cells.Get(0, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sprImportDos_Sheet1.ColumnHeader.Cells.Get(0, 0).Value = "Section Heading"
        Me.sprImportDos_Sheet1.ColumnHeader.Cells.Get(0, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sprImportDos_Sheet1.ColumnHeader.Cells.Get(0, 1).Value = "Don't Print"
        Me.sprImportDos_Sheet1.ColumnHeader.DefaultStyle.BackColor = System.Drawing.Color.Silver
        Me.sprImportDos_Sheet1.ColumnHeader.DefaultStyle.Locked = False
        Me.sprImportDos_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.sprImportDos_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.sprImportDos_Sheet1.ColumnHeader.Rows.Get(0).Height = 40.0!
        Me.sprImportDos_Sheet1.ColumnHeader.Visible = False
        Me.sprImportDos_Sheet1.Columns.Get(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.sprImportDos_Sheet1.Columns.Get(0).Label = "Section Heading"
        Me.sprImportDos_Sheet1.Columns.Get(0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.sprImportDos_Sheet1.Columns.Get(0).Width = 136.0!
        Me.sprImportDos_Sheet1.Columns.Get(1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.sprImportDos_Sheet1.Columns.Get(1).Label = "Don't Print"
        Me.sprImportDos_Sheet1.Columns.Get(1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.sprImportDos_Sheet1.Columns.Get(1).Width = 188.0!
        Me.sprImportDos_Sheet1.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sprImportDos_Sheet1.DefaultStyle.Locked = False
        Me.sprImportDos_Sheet1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.sprImportDos_Sheet1.DefaultStyle.Parent = "DataAreaDefault"
        Me.sprImportDos_Sheet1.RowHeader.Columns.Default.Resizable = False
        Me.sprImportDos_Sheet1.RowHeader.Columns.Get(0).Width = 30.0!
        Me.sprImportDos_Sheet1.RowHeader.DefaultStyle.BackColor = System.Drawing.Color.LightSteelBlue
        Me.sprImportDos_Sheet1.RowHeader.DefaultStyle.Locked = False
        Me.sprImportDos_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.sprImportDos_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.sprImportDos_Sheet1.RowHeader.Visible = False
        Me.sprImportDos_Sheet1.Rows.Default.Height = 25.0!
        Me.sprImportDos_Sheet1.Rows.Get(0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.sprImportDos_Sheet1.Rows.Get(1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.sprImportDos_Sheet1.SheetCornerStyle.BackColor = System.Drawing.Color.Silver
        Me.sprImportDos_Sheet1.SheetCornerStyle.Locked = False
        Me.sprImportDos_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.sprImportDos_Sheet1.SheetCornerStyle.Parent = "HeaderDefault"
        Me.sprImportDos_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'OFD
        '
        Me.OFD.FileName = "OpenFileDialog1"
        '
        'chkDefault
        '
        Me.chkDefault.Location = New System.Drawing.Point(453, 105)
        Me.chkDefault.Name = "chkDefault"
        Me.chkDefault.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDefault.Properties.Appearance.Options.UseFont = True
        Me.chkDefault.Properties.Caption = "Set As Default"
        Me.chkDefault.Size = New System.Drawing.Size(123, 21)
        Me.chkDefault.TabIndex = 60
        '
        'tButExit
        '
        Me.tButExit.ImageIndex = 3
        Me.tButExit.Name = "tButExit"
        Me.tButExit.Text = "Exit"
        '
        'tButDelete
        '
        Me.tButDelete.Enabled = False
        Me.tButDelete.ImageIndex = 6
        Me.tButDelete.Name = "tButDelete"
        Me.tButDelete.Text = "Delete"
        '
        'tButImport
        '
        Me.tButImport.ImageIndex = 5
        Me.tButImport.Name = "tButImport"
        Me.tButImport.Text = "Import"
        '
        'tButExport
        '
        Me.tButExport.ImageIndex = 4
        Me.tButExport.Name = "tButExport"
        Me.tButExport.Text = "Export"
        '
        'tButPreview
        '
        Me.tButPreview.ImageIndex = 2
        Me.tButPreview.Name = "tButPreview"
        Me.tButPreview.Text = "Preview"
        Me.tButPreview.ToolTipText = "ShortCut : F12"
        '
        'tButSaveAs
        '
        Me.tButSaveAs.ImageIndex = 1
        Me.tButSaveAs.Name = "tButSaveAs"
        Me.tButSaveAs.Text = "Save As"
        Me.tButSaveAs.ToolTipText = "ShortCut : F11"
        '
        'tButSave
        '
        Me.tButSave.ImageIndex = 0
        Me.tButSave.Name = "tButSave"
        Me.tButSave.Text = "Save"
        Me.tButSave.ToolTipText = "ShortCut : F10"
        '
        'ToolBar1
        '
        Me.ToolBar1.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tButSave, Me.tButSaveAs, Me.tButPreview, Me.tButExport, Me.tButImport, Me.tButDelete, Me.tButExit})
        Me.ToolBar1.ButtonSize = New System.Drawing.Size(60, 35)
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.ImageList = Me.ImageList2
        Me.ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(1026, 43)
        Me.ToolBar1.TabIndex = 58
        '
        'lblmsg
        '
        Me.lblmsg.Appearance.Font = New System.Drawing.Font("Times New Roman", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblmsg.Appearance.Options.UseFont = True
        Me.lblmsg.Location = New System.Drawing.Point(32, 436)
        Me.lblmsg.Name = "lblmsg"
        Me.lblmsg.Size = New System.Drawing.Size(158, 17)
        Me.lblmsg.TabIndex = 58
        Me.lblmsg.Text = "Note: Portrait Format Only"
        '
        'ReportsPrintSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1026, 652)
        Me.Controls.Add(Me.chkDefault)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.SpModule)
        Me.Controls.Add(Me._lblHeader)
        Me.Controls.Add(Me.BtnOpenDesign)
        Me.Controls.Add(Me.ToolBar1)
        Me.Name = "ReportsPrintSettings"
        Me.Text = "WindowsPrintSettings"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.spPageSettings, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spPageSettings_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SpModule, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SpModule_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.XtraTabPage1.ResumeLayout(False)
        Me.XtraTabPage1.PerformLayout()
        Me.XtraTabPage3.ResumeLayout(False)
        CType(Me.SpFooterMessage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SpFooterMessage_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SpHeaderMessage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SpHeaderMessage_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.XtraTabPage4.ResumeLayout(False)
        CType(Me.SpImport, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SpImport_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.XtraTabPage2.ResumeLayout(False)
        CType(Me.spOrderOfDetailSec, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spOrderOfDetailSec_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.XtraTabPage5.ResumeLayout(False)
        Me.XtraTabPage5.PerformLayout()
        CType(Me.sprGrp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sprGrp_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sprImportDos, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sprImportDos_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkDefault.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
