Imports Fennoren.Win.Dshopaid.WindowsReportDesigner
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

''' <summary>The main window, started as the program starts it, and the settings window it opens.</summary>
Public MustInherit Class WindowFixture
    Implements IDisposable

    ''' <summary>
    ''' Main is shown afresh for every test by the constructor and closed by Dispose.
    ''' </summary>
    Protected ReadOnly Main As MDIParent1
    ''' <summary>
    ''' Captured by a Load handler added after construction, so it sees the window state the form's
    ''' own load leaves behind.
    ''' </summary>
    Protected StateAfterLoad As FormWindowState
    ''' <summary>
    ''' Set by OpenSettings, or directly by a test, and read by every helper below, so one of those
    ''' must run before Sheet, Run or ClickToolbar.
    ''' </summary>
    Protected Settings As ReportsPrintSettings

    Public Sub New()
        ' Every test starts from a freshly reset database, which assertions such as a single
        ' Standard setting depend on.
        Harness.ResetDatabase()
        Main = Harness.Ui(Function()
                              Dim F As New MDIParent1
                              AddHandler F.Load, Sub() StateAfterLoad = F.WindowState
                              F.Show()
                              Return F
                          End Function)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Drops any queued answers a test left unused so they cannot reach the next test; closing
        ' the MDI parent also closes its child windows.
        Harness.Answers.Clear()
        Harness.Ui(Sub() Main.Close())
    End Sub

    Protected Function OpenSettings() As ReportsPrintSettings
        ' Opens the settings window through the menu, as a user would, and takes the first MDI
        ' child as that window.
        Harness.Ui(Sub() DirectCast(Harness.Member(Main, "MenuItem2"), MenuItem).PerformClick())
        Settings = Harness.Ui(Function() DirectCast(Main.MdiChildren(0), ReportsPrintSettings))
        Return Settings
    End Function

    Protected Function Sheet(ByVal Name As String) As SheetView
        ' Controls are private, so they are reached by name through Harness.Member, and each
        ' helper works on the spread's active sheet.
        Return DirectCast(Harness.Member(Settings, Name), FpSpread).ActiveSheet
    End Function

    ''' <summary>Calls a handler or method of the settings window on the UI thread.</summary>
    Protected Function Run(ByVal Name As String, ParamArray Args() As Object) As Object
        ' Handlers are called with Nothing as sender and whatever event arguments the real event
        ' would carry.
        Return Harness.Ui(Function() Harness.Member(Settings, Name, Args))
    End Function

    Protected Sub ClickToolbar(ByVal Button As String)
        ' The real button object is fetched on the UI thread and wrapped in click arguments so the
        ' toolbar handler can tell which button was pressed.
        Dim B As ToolBarButton = Harness.Ui(Function() DirectCast(Harness.Member(Settings, Button), ToolBarButton))
        Run("ToolBar1_ButtonClick", Nothing, New ToolBarButtonClickEventArgs(B))
    End Sub

    ''' <summary>Previews from the settings window, submitting dates that cover the sample's bills.</summary>
    Protected Function Preview() As DevExpress.XtraReports.UI.XtraReport
        Dim Rep As DevExpress.XtraReports.UI.XtraReport = Nothing
        Harness.WhenModal(Sub(F)
                              Rep = DirectCast(Harness.Member(Settings, "Rep"), DevExpress.XtraReports.UI.XtraReport)
                              ' The report must have no pages when the parameter form appears, so
                              ' it is only built after Submit.
                              Assert.Empty(Rep.PrintingSystem.Pages)
                              Dim Dates As List(Of DateTimePicker) = Controls(Of DateTimePicker)(F)
                              ' The first two date pickers are taken as from and to; the range
                              ' covers all of 2026, where the sample's bills lie.
                              Dates(0).Value = #1/1/2026# : Dates(1).Value = #12/31/2026#
                              Controls(Of Button)(F).First(Function(X) X.Text = "Submit").PerformClick()
                              ' Closing the form after Submit lets the preview click return; Rep
                              ' is the report captured while the form was open.
                              F.Close()
                          End Sub)
        ClickToolbar("tButPreview")
        Return Rep
    End Function

    ' Chooses or types a setting name in the list, as the combo's close-up hands it on.
    Protected Sub ChooseSetting(ByVal Name As String)
        Harness.Ui(Sub() Sheet("SpModule").Cells(1, 1).Text = Name)
        ' Row 1, column 1 is the setting combo; the handler reads the name from that cell's text.
        Run("SpModule_ComboCloseUp", Nothing, New EditorNotifyEventArgs(Nothing, Nothing, 1, 1))
    End Sub
End Class

''' <summary>Start, Windows Print, choosing settings and papers, exit.</summary>
Public Class WindowTests
    Inherits WindowFixture

    <Fact>
    Public Sub MainWindowOpensMaximizedWithTheOrganisation()
        ' The organisation name is filled while the main window loads.
        Assert.Equal("Sample Traders", Util.OrgName)
        Assert.Equal(FormWindowState.Maximized, StateAfterLoad)
    End Sub

    <Fact>
    Public Sub WindowsPrintShowsTheReportItsPapersAndItsSettings()
        OpenSettings()
        Harness.Ui(Sub()
                       Dim M As SheetView = Sheet("SpModule"), P As SheetView = Sheet("spPageSettings")
                       Assert.Equal("Sales Register", M.Cells(0, 1).Text)
                       Dim Papers As ComboBoxCellType = DirectCast(P.Cells(0, 1).CellType, ComboBoxCellType)
                       Assert.Equal("Custom", Papers.Items(0))
                       ' Custom comes first, followed by the printer's paper names.
                       Assert.True(Papers.Items.Length > 1)
                       Assert.Equal("A4", P.Cells(0, 1).Text)
                       ' PaperSize measures in hundredths of an inch, so dividing by 100 gives
                       ' inches: an A4 height of 1169 shows as 11.69.
                       Dim A4 As Drawing.Printing.PaperSize = New Drawing.Printing.PrinterSettings().PaperSizes.Cast(Of Drawing.Printing.PaperSize).First(Function(S) S.PaperName = "A4")
                       Assert.Equal(CStr(A4.Height / 100), P.Cells(1, 1).Text)
                       Assert.Equal(CStr(A4.Width / 100), P.Cells(2, 1).Text)
                       Assert.Equal("Portrait", P.Cells(3, 1).Text)
                       Dim List As ComboBoxCellType = DirectCast(M.Cells(1, 1).CellType, ComboBoxCellType)
                       ' "Add New" is the last entry, after the stored setting names.
                       Assert.Equal("Add New", List.Items(List.Items.Length - 1))
                       Assert.Equal("Standard", M.Cells(1, 1).Text)
                       Assert.Equal("Sales for the year", Sheet("SpHeaderMessage").Cells(0, 0).Text)
                       ' Standard is the default setting, so it is chosen on open and the default
                       ' box is checked.
                       Assert.True(DirectCast(Harness.Member(Settings, "chkDefault"), DevExpress.XtraEditors.CheckEdit).Checked)
                   End Sub)
        Assert.Empty(Harness.Messages)
        ' Loading the list again gives its connection back each time.
        Dim Sessions As Func(Of Integer) = Function() CInt(Harness.Query("Show Status Like 'Threads_connected'").Rows(0)(1))
        Dim Before As Integer = Sessions()
        For Load As Integer = 1 To 5
            Run("LoadSettingName", False)
        Next
        Assert.True(Sessions() - Before <= 1)
    End Sub

    <Fact>
    Public Sub Report198FetchesItsDataWithoutTheDate()
        ' The procedure returns its Date argument, or 'none' when it receives NULL, so the fetched
        ' data shows whether a date was passed.
        Harness.Query("Create Or Replace Procedure dsp_AsOf(`Date` DATETIME) Select IfNull(`Date`, 'none') As AsOf")
        ' Copies report 101's action rows to report 198, pointing them at this procedure.
        Harness.Query("Insert Into reportaction Select 198, Selectmode, 'dsp_AsOf', PrintId, SummaryRowsVisible, PrintCountTable From reportaction Where Reportid = 101")
        OpenSettings()
        ' The report id is kept in the Tag of the report cell, so setting it switches the window
        ' to report 198 without reopening it.
        Harness.Ui(Sub() Sheet("SpModule").Cells(0, 1).Tag = 198)
        Dim Params As New MyParameterCollection From {New MyParameter("@Date", "2026-03-10")}
        ' A date parameter is supplied, yet the fetched row must read 'none', so report 198 calls
        ' its procedure without the date.
        Harness.Ui(Sub() Settings.ReportParams = Params)
        Run("LoadDetailSection")
        Assert.Empty(Harness.Messages)
        Assert.Equal("none", DirectCast(Harness.Member(Settings, "DsPRINT"), DataSet).Tables(0).Rows(0)("AsOf").ToString)
    End Sub

    <Fact>
    Public Sub ChoosingASettingLoadsItAndAddNewResetsTheWindow()
        OpenSettings()
        ChooseSetting("Add New")
        ' "Add New" empties the header message and unchecks the default box.
        Assert.Equal("", Harness.Ui(Function() Sheet("SpHeaderMessage").Cells(0, 0).Text))
        Assert.False(Harness.Ui(Function() DirectCast(Harness.Member(Settings, "chkDefault"), DevExpress.XtraEditors.CheckEdit).Checked))
        ChooseSetting("Standard")
        Assert.Equal("Sales for the year", Harness.Ui(Function() Sheet("SpHeaderMessage").Cells(0, 0).Text))
        Assert.Equal("Thank you", Harness.Ui(Function() Sheet("SpFooterMessage").Cells(0, 0).Text))
        ' The window title follows the chosen setting name.
        Assert.Equal("Report Print Design - Standard", Harness.Ui(Function() Settings.Text))
        Assert.Empty(Harness.Messages)
    End Sub

    <Fact>
    Public Sub ChangingThePaperFillsAndLocksItsSizeButCustomLeavesItOpen()
        OpenSettings()
        ' A5's size comes from the printer settings, so the expected numbers match whatever the
        ' machine reports.
        Dim A5 As Drawing.Printing.PaperSize = New Drawing.Printing.PrinterSettings().PaperSizes.Cast(Of Drawing.Printing.PaperSize).First(Function(S) S.PaperName = "A5")
        For Each Paper As String In {"A5", "Custom"}
            Harness.Ui(Sub() Sheet("spPageSettings").Cells(0, 1).Text = Paper)
            ' The change arguments name row 0, column 1, the paper cell, which is what the handler
            ' reacts to.
            Run("spPageSettings_Change", Nothing, New ChangeEventArgs(Nothing, 0, 1))
            Harness.Ui(Sub()
                           Dim P As SheetView = Sheet("spPageSettings")
                           If Paper = "A5" Then
                               Assert.Equal(CStr(A5.Height / 100), P.Cells(1, 1).Text)
                               Assert.Equal(CStr(A5.Width / 100), P.Cells(2, 1).Text)
                           End If
                           ' A named paper fills and locks both size cells; Custom leaves them
                           ' editable.
                           Assert.Equal(Paper = "A5", P.Cells(1, 1).Locked)
                           Assert.Equal(Paper = "A5", P.Cells(2, 1).Locked)
                       End Sub)
        Next
    End Sub

    <Fact>
    Public Sub WithoutAReportTheWindowAsksForOne()
        Settings = Harness.Ui(Function()
                                  ' Shown directly instead of through the menu, the window has no
                                  ' chosen report, so loading raises a "not found" message and
                                  ' Preview is refused.
                                  Dim F As New ReportsPrintSettings With {.MdiParent = Main}
                                  F.Show()
                                  Return F
                              End Function)
        Assert.Contains("not found", Harness.Messages(0))
        ClickToolbar("tButPreview")
        Assert.Equal("Select the Report to perform", Harness.Messages.Last())
    End Sub

    <Fact>
    Public Sub ExitAsksFirst()
        OpenSettings()
        ' No keeps the window open; the later Yes closes and disposes it.
        Harness.Answers.Enqueue(DialogResult.No)
        ClickToolbar("tButExit")
        Assert.Contains("Do You Want To Exit From The Design?", Harness.Messages)
        Assert.False(Harness.Ui(Function() Settings.IsDisposed))
        Harness.Answers.Enqueue(DialogResult.Yes)
        ClickToolbar("tButExit")
        Assert.True(Harness.Ui(Function() Settings.IsDisposed))
    End Sub
End Class
