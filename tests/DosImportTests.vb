Imports Fennoren.Win.Dshopaid.WindowsReportDesigner
Imports FarPoint.Win.Spread

''' <summary>A setting built from the report's DOS layout.</summary>
Public Class DosImportTests
    Inherits WindowFixture

    ''' <summary>
    ''' Drives the settings window through a DOS import. It picks the tab at index 4, checks that
    ''' the group sheet's first row is Area, and ticks or clears that row's box per GroupByArea. It
    ''' then types the setting name and calls the import sheet's button-click handler directly, for
    ''' the cell given in the event args, instead of clicking.
    ''' </summary>
    Private Sub ImportFromDos(ByVal Name As String, ByVal GroupByArea As Boolean)
        OpenSettings()
        Harness.Ui(Sub() DirectCast(Harness.Member(Settings, "TabControl1"), DevExpress.XtraTab.XtraTabControl).SelectedTabPageIndex = 4)
        Harness.Ui(Sub()
                       Dim Groups As SheetView = Sheet("sprGrp")
                       Assert.Equal("Area", Groups.Cells(0, 1).Text)
                       Groups.Cells(0, 0).Value = GroupByArea
                       Sheet("sprImportDos").Cells(1, 1).Text = Name
                   End Sub)
        Run("sprImportDos_ButtonClicked", Nothing, New EditorNotifyEventArgs(Nothing, Nothing, 2, 0))
    End Sub

    <Fact>
    Public Sub ImportFromDosStoresANewSettingWithItsLayout()
        ImportFromDos("From Dos", True)
        Assert.Contains("Settings have been saved successfully", Harness.Messages)
        ' Joins the saved design to its setting on Reportid, Selectmode and SettingNo; Rows(0)
        ' throws if no setting named From Dos was saved.
        Dim Design As String = Harness.Query("Select Design From reportsprintdesigncustomized Join reportssprintsettingscustomized Using (Reportid, Selectmode, SettingNo) Where SettingName = 'From Dos'").Rows(0)(0).ToString
        Assert.Contains("Grand Total", Design)
        Assert.Contains("Sub Total", Design)
        Assert.Contains("1 Detail Section.Amount", Design)
        ' On paper three inches high the report runs to several pages; the grand total is the whole report's.
        Harness.Ui(Sub() Sheet("spPageSettings").Cells(0, 1).Text = "Custom")
        ' The paper cell's change handler is run by hand for row 0, column 1, after Custom is
        ' typed and before the height of 3 goes into the row below.
        Run("spPageSettings_Change", Nothing, New ChangeEventArgs(Nothing, 0, 1))
        Harness.Ui(Sub() Sheet("spPageSettings").Cells(1, 1).Text = "3")
        Dim Rep As DevExpress.XtraReports.UI.XtraReport = Preview()
        Assert.True(Rep.PrintingSystem.Pages.Count > 1)
        Assert.Contains("16282.49", PrintTests.PageTexts(Rep.PrintingSystem.Pages.Last()))
    End Sub

    <Fact>
    Public Sub ImportFromDosRefusesAWideLayoutUnequalListsAndNoName()
        ' Six widths totalling 8+10+34+10+8+12 = 82 pass the 78 limit named in the expected
        ' message, so nothing is saved and the module sheet stays on Add New.
        Harness.Query("Update reportprintinfo Set columnlength = '8|10|34|10|8|12'")
        ImportFromDos("Too Wide", False)
        Assert.Contains("Width Exceeds the limit (MaxLimit:78)", Harness.Messages)
        Assert.Equal("Add New", Harness.Ui(Function() Sheet("SpModule").Cells(1, 1).Text))
        Assert.DoesNotContain("Unable to retreive the selected setting details", Harness.Messages)
        ' Five widths, 60 in all, now fit under the limit; the retry reuses the name still in the
        ' sheet and is expected to be refused as not valid to convert.
        Harness.Query("Update reportprintinfo Set columnlength = '8|10|24|10|8'")
        Run("sprImportDos_ButtonClicked", Nothing, New EditorNotifyEventArgs(Nothing, Nothing, 2, 0))
        Assert.Contains("Selected Setting Not Valid To Convert", Harness.Messages)
        Harness.Ui(Sub() Sheet("sprImportDos").Cells(1, 1).Text = "")
        Run("sprImportDos_ButtonClicked", Nothing, New EditorNotifyEventArgs(Nothing, Nothing, 2, 0))
        Assert.Equal("Enter Valid SettingName to Save", Harness.Messages.Last())
        ' Still a single setting row: none of the three refused imports may add one.
        Assert.Equal(1, Harness.Query("Select * From reportssprintsettingscustomized").Rows.Count)
    End Sub
End Class
