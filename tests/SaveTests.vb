Imports Fennoren.Win.Dshopaid.WindowsReportDesigner
Imports FarPoint.Win.Spread
Imports DevExpress.XtraReports.UserDesigner

''' <summary>Save, Save As, and Save in the designer.</summary>
Public Class SaveTests
    Inherits WindowFixture

    Private Sub TypeSetting(ByVal Name As String)
        ChooseSetting("Add New")
        Harness.Ui(Sub() Sheet("SpModule").Cells(1, 1).Text = Name)
    End Sub

    Private Function Setting(ByVal Name As String) As DataTable
        ' Joins each setting row to its design row on report id, select mode and setting number,
        ' then filters by name, so one query lets a test check both tables.
        Return Harness.Query("Select s.*, d.Design From reportssprintsettingscustomized s Join reportsprintdesigncustomized d Using (Reportid, Selectmode, SettingNo) Where SettingName = '" & Name & "'")
    End Function

    <Fact>
    Public Sub SaveStoresANewSettingAndItsPageSettingsLoadBack()
        OpenSettings()
        ' Choosing "Add New" first resets the window, and the typed name then sits in the setting
        ' cell without the close-up handler running again, so Save reads it as a new name.
        TypeSetting("Monthly")
        Harness.Ui(Sub()
                       ' Row 3 of the page sheet is the orientation, shown as "Portrait" on open;
                       ' setting it to 1 is what later appears as Landscape="True" in the stored
                       ' design.
                       Sheet("spPageSettings").Cells(3, 1).Value = 1
                       Sheet("SpHeaderMessage").Cells(0, 0).Text = "Monthly sales"
                   End Sub)
        ClickToolbar("tButSave")
        Assert.Contains("Settings have been saved successfully", Harness.Messages)
        Dim Row As DataRow = Setting("Monthly").Rows(0)
        ' The reset database holds only Standard with number 1, so the first new setting is
        ' numbered 2.
        Assert.Equal(2, CInt(Row("SettingNo")))
        Assert.Equal("Monthly sales", Row("HeaderMessage1"))
        Assert.Contains("Landscape=""True""", Row("Design").ToString)
        ' After saving, the window still shows the new name and its orientation, so the saved
        ' setting is loaded back rather than the window being cleared.
        Assert.Equal("Monthly", Harness.Ui(Function() Sheet("SpModule").Cells(1, 1).Text))
        Assert.Equal("1", Harness.Ui(Function() CStr(Sheet("spPageSettings").Cells(3, 1).Value)))
    End Sub

    <Fact>
    Public Sub SaveUpdatesTheChosenSetting()
        OpenSettings()
        Harness.Ui(Sub() Sheet("SpFooterMessage").Cells(1, 0).Text = "Goods once sold")
        ClickToolbar("tButSave")
        Assert.Equal("Goods once sold", Setting("Standard").Rows(0)("FooterMessage2"))
        ' Saving the chosen setting changes its row in place: the table still holds only its
        ' starting row.
        Assert.Equal(1, Harness.Query("Select * From reportssprintsettingscustomized").Rows.Count)
    End Sub

    <Fact>
    Public Sub SaveRefusesNoNameAddNewDefaultAndAnExistingName()
        OpenSettings()
        ' Each pair is a name typed into the setting cell and the one message Save must raise for
        ' it; "default" gets a different wording from an empty name or "Add New".
        For Each Refused As String() In {New String() {"", "Enter the Setting Name to Save"}, New String() {"Add New", "Enter the Setting Name to Save"},
                                          New String() {"default", "Enter the Valid Setting Name to Save"}}
            TypeSetting(Refused(0))
            ' Cleared before each click so the equality check sees only the message of this
            ' attempt, not anything raised while choosing "Add New".
            Harness.Messages.Clear()
            ClickToolbar("tButSave")
            Assert.Equal({Refused(1)}, Harness.Messages)
        Next
        Harness.Messages.Clear()
        AnswerText("Standard")
        ClickToolbar("tButSaveAs")
        Assert.Equal({"Standard is Already Exists"}, Harness.Messages)
        ' None of the refused attempts wrote a row.
        Assert.Equal(1, Harness.Query("Select * From reportssprintsettingscustomized").Rows.Count)
    End Sub

    <Fact>
    Public Sub SaveAsAsksANameAndStoresANewSetting()
        OpenSettings()
        AnswerText("Copy Of Standard")
        ClickToolbar("tButSaveAs")
        Dim Row As DataRow = Setting("Copy Of Standard").Rows(0)
        Assert.Equal(2, CInt(Row("SettingNo")))
        ' "Grand Total" belongs to Standard's layout, so Save As copies the open design into the
        ' new setting.
        Assert.Contains("Grand Total", Row("Design").ToString)
    End Sub

    Private Sub SaveInDesigner()
        ' The designer form is modal, so this handler is registered before the button click; it
        ' runs the designer's own Save command and closes the form so the click can return.
        Harness.WhenModal(Sub(F)
                              DirectCast(F, XRDesignFormEx).DesignPanel.ExecCommand(ReportCommand.SaveFile)
                              F.Close()
                          End Sub)
        Run("BtnOpenDesign_Click", Nothing, EventArgs.Empty)
    End Sub

    <Fact>
    Public Sub DesignerSaveStoresTheLayoutOfTheChosenSetting()
        OpenSettings()
        SaveInDesigner()
        Assert.Contains("Setting have been saved successflly", Harness.Messages)
        ' The saved layout names itself after the report and the setting, joined by a dash.
        Assert.Contains("Name=""Sales Register-Standard""", Setting("Standard").Rows(0)("Design").ToString)
    End Sub

    <Fact>
    Public Sub DesignerRefusesASettingNotYetSaved()
        ' With no setting marked default, the window opens without a stored setting chosen, which
        ' the designer's save refuses.
        Harness.Query("Update reportssprintsettingscustomized Set IsDefault = 0")
        OpenSettings()
        SaveInDesigner()
        Assert.Contains("Unable to save setting" & vbCrLf & "Please try to save through main screen", Harness.Messages)
    End Sub
End Class
