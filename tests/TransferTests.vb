Imports Fennoren.Win.Dshopaid.WindowsReportDesigner
Imports FarPoint.Win.Spread

''' <summary>Export, Import and Delete of a setting.</summary>
Public Class TransferTests
    Inherits WindowFixture

    ''' <summary>
    ''' The export folder is the setting name followed by Util.GetDate's date as ddMMyy; the path is
    ''' relative, so it resolves against the test run's working directory.
    ''' </summary>
    Private ReadOnly Folder As String = "Standard" & Format(Util.GetDate(Nothing, Nothing, ""), "ddMMyy")

    Private Function Count(ByVal Criteria As String) As Integer
        ' Criteria is appended as raw SQL; passing "1=1" counts every row.
        Return Harness.Query("Select * From reportssprintsettingscustomized Where " & Criteria).Rows.Count
    End Function

    ''' <summary>Exports Standard, then picks its folder on the Import tab (OK in the folder dialog).</summary>
    Private Sub ExportAndSelect(Optional ByVal AsNotDefault As Boolean = False)
        ' Optionally clears IsDefault on every setting before the window opens, so Standard is no
        ' longer the default when the import runs.
        If AsNotDefault Then Harness.Query("Update reportssprintsettingscustomized Set IsDefault = 0")
        OpenSettings()
        ChooseSetting("Standard")
        ClickToolbar("tButExport")
        ClickToolbar("tButImport")
        ' The last import path is a private field, so reflection sets it to the absolute path of
        ' the exported folder before the folder button is clicked.
        Dim Field As Reflection.FieldInfo = GetType(ReportsPrintSettings).GetField("LastImportFilePath", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        Field.SetValue(Settings, IO.Path.GetFullPath(Folder))
        ' The modal handler answers the folder dialog with OK, so the click on row 0, column 1 of
        ' the import sheet takes that folder.
        Harness.WhenModal(Sub(F) F.DialogResult = DialogResult.OK)
        Run("SpImport_ButtonClicked", Nothing, New EditorNotifyEventArgs(Nothing, Nothing, 0, 1))
    End Sub

    Private Sub Import(ByVal Name As String)
        ' Row 4, column 1 holds the name to store under; row 3 shows the name read from the
        ' folder, and row 5's button performs the import.
        Harness.Ui(Sub() Sheet("SpImport").Cells(4, 1).Text = Name)
        Run("SpImport_ButtonClicked", Nothing, New EditorNotifyEventArgs(Nothing, Nothing, 5, 1))
    End Sub

    <Fact>
    Public Sub ExportWritesTheSettingAndItsDesignIntoAFolder()
        OpenSettings()
        ClickToolbar("tButExport")
        Assert.Contains("Setting : 'Standard' Exported Successfully ", Harness.Messages)
        Dim Settings As New DataSet, Design As New DataSet
        ' Export writes two XML files into the folder, named after it: the prefix 1- holds the
        ' settings row and 2- holds the design row.
        Settings.ReadXml(IO.Path.Combine(Folder, "1-" & Folder & ".Txt"))
        Design.ReadXml(IO.Path.Combine(Folder, "2-" & Folder & ".Txt"))
        Assert.Equal("Standard", Settings.Tables(0).Rows(0)("SettingName"))
        Assert.Contains("Grand Total", Design.Tables(0).Rows(0)("Design").ToString)
    End Sub

    <Fact>
    Public Sub ImportStoresTheFolderUnderANewNameAndAsksBeforeOverwriting()
        ExportAndSelect(True)
        Assert.Equal("Standard", Harness.Ui(Function() Sheet("SpImport").Cells(3, 1).Text))
        Import("Imported")
        Assert.Contains("Settings Name : Imported Imported Successfully!!", Harness.Messages)
        ' Standard keeps number 1, so the imported setting gets number 2 along with Standard's
        ' design.
        Assert.Equal(1, Count("SettingName = 'Imported' And SettingNo = 2"))
        Assert.Contains("Grand Total", Harness.Query("Select Design From reportsprintdesigncustomized Where SettingNo = 2").Rows(0)(0).ToString)
        ' No answers the overwrite question, so the second import leaves the existing row as it
        ' is.
        Harness.Answers.Enqueue(DialogResult.No)
        Import("Imported")
        Assert.Contains("Setting Name 'Imported' Already Found" & vbNewLine & "Do You Want To Overwrite?", Harness.Messages)
        Assert.Equal(1, Count("SettingName = 'Imported' And SettingNo = 2"))
        ' Another report's setting of the same number stays when this one is overwritten.
        Harness.Query("Insert Into reportssprintsettingscustomized (Reportid, Selectmode, SettingNo, SettingName) Values (102, 'S', 2, 'Other Report')")
        Import("Imported")
        Assert.Equal("Settings Name : Imported Imported Successfully!!", Harness.Messages.Last())
        Assert.Equal(1, Count("SettingName = 'Imported' And SettingNo = 2"))
        Assert.Equal(1, Count("Reportid = 102"))
        ' Three rows remain, Standard, Imported and the other report's row, so the overwrite
        ' replaced only this report's setting 2.
        Assert.Equal(3, Count("1=1"))
    End Sub

    <Fact>
    Public Sub ImportRefusesADefaultNameNoNameAndFilesOfDifferentSettings()
        ExportAndSelect()
        Import("Standard")
        ' Without the IsDefault update Standard is still the default, so importing under its name
        ' is refused.
        Assert.Contains("Has Already Found As Default Setting", Harness.Messages.Last())
        Import("")
        Assert.Equal("Enter The Setting Name To Save", Harness.Messages.Last())
        Dim DesignFile As String = IO.Path.Combine(Folder, "2-" & Folder & ".Txt")
        ' Changing the design file's setting number from 1 to 7 makes the two files disagree, and
        ' choosing the folder again is then refused before any name is asked.
        IO.File.WriteAllText(DesignFile, IO.File.ReadAllText(DesignFile).Replace("<SettingNo>1<", "<SettingNo>7<"))
        Harness.WhenModal(Sub(F) F.DialogResult = DialogResult.OK)
        Run("SpImport_ButtonClicked", Nothing, New EditorNotifyEventArgs(Nothing, Nothing, 0, 1))
        Assert.Equal("Cann't Import File" & vbNewLine & "The Files Of This Folder Are From Different Settings", Harness.Messages.Last())
        ' None of the refused imports stored a row.
        Assert.Equal(1, Count("1=1"))
    End Sub

    <Fact>
    Public Sub DeleteAsksThenRemovesTheSettingAndItsLayout()
        OpenSettings()
        ' The reset database allows deleting print settings, so the button starts enabled;
        ' DeleteButtonFollowsTheOption turns that option off.
        Assert.True(Harness.Ui(Function() DirectCast(Harness.Member(Settings, "tButDelete"), ToolBarButton).Enabled))
        ' The first click is answered No and deletes nothing; the second is not answered No and
        ' removes both the setting and its design row.
        Harness.Answers.Enqueue(DialogResult.No)
        ClickToolbar("tButDelete")
        Assert.Equal(1, Count("1=1"))
        ClickToolbar("tButDelete")
        Assert.Contains("Do you wish to delete the selected setting?", Harness.Messages)
        Assert.Equal(0, Count("1=1"))
        Assert.Equal(0, Harness.Query("Select * From reportsprintdesigncustomized").Rows.Count)
    End Sub

    <Fact>
    Public Sub ExportAndDeleteRefuseWhenNoSettingIsChosen()
        OpenSettings()
        ' "Add New" leaves no stored setting chosen, which Export and Delete each check before
        ' writing files or removing rows.
        ChooseSetting("Add New")
        ClickToolbar("tButExport")
        Assert.Equal("Select valid Setting", Harness.Messages.Last())
        ClickToolbar("tButDelete")
        Assert.Equal("No Setting Has Been Selected To Delete", Harness.Messages.Last())
        Assert.Equal(1, Count("1=1"))
    End Sub

    <Fact>
    Public Sub DeleteButtonFollowsTheOption()
        ' The option is changed before OpenSettings so the window sees it when it loads.
        Harness.Query("Update optionparameters Set OptionValue = '0' Where OptionName = 'Allow To Delete Print Settings'")
        OpenSettings()
        Assert.False(Harness.Ui(Function() DirectCast(Harness.Member(Settings, "tButDelete"), ToolBarButton).Enabled))
    End Sub
End Class
