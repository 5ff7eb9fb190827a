''' <summary>
''' Drives RfToolForm through its buttons, combos and dialogs, then checks labels, title, report
''' rows, messages and written files. Each test gets a fresh FormTest: its constructor clears
''' Messages and deletes every xml file in Folder. Most tests then call WriteLastConfig before
''' starting the form, so the form opens on a known saved report (S210 is always 1 there). A modal
''' window blocks the click that opens it, so its answer is queued first with Answer, AnswerMessage
''' or AnswerFile, and a timer on the form's thread answers it.
''' </summary>
Public Class JobTests
    Inherits FormTest

    ''' <summary>
    ''' Queues the LanguageForm answer before clicking but_Tongue, because that click returns only
    ''' once the dialog closes. The list holds the combo's items followed by the text the dialog
    ''' opened with, so callers can see what was preselected. Index 1 is then chosen.
    ''' </summary>
    Private Shared Function ChooseItalian(ByVal form As RfToolForm) As List(Of String)
        Dim languages As New List(Of String)
        Answer("LanguageForm", Sub(shown)
                                   Dim dialog = CType(shown, LanguageForm)
                                   languages.AddRange(dialog.cbx_Language.Items.Cast(Of String))
                                   languages.Add(dialog.cbx_Language.Text)
                                   dialog.cbx_Language.SelectedIndex = 1
                                   dialog.but_OK.PerformClick()
                               End Sub)
        form.but_Tongue.PerformClick()
        Return languages
    End Function

    <Fact>
    Public Sub LanguageChoiceRelabelsTheControlsTheTitleAndTheReport()
        WriteLastConfig(3, 0)
        Dim form = StartForm()
        ' The two offered languages, then "English" as the selection the dialog opened with.
        Assert.Equal({"English", "Italiano", "English"}, ChooseItalian(form))
        Assert.Equal("Leggi", form.but_RetrieveModule.Text)
        Assert.Equal("< Indietro", form.but_Back.Text)
        Assert.EndsWith("(di base)", form.Text)
        ' Only the labels change: the values stay the same, and S210=1 still reads 19200.
        Assert.Equal("Canale radio=3, Velocità=19200, Potenza in uscita=10", ReportRows(form))
    End Sub

    <Fact>
    Public Sub LanguageChoiceWithNoReportRelabelsTheReportHeaders()
        ' There is no WriteLastConfig here, and FormTest deleted every xml file, so the form
        ' starts with an empty report. Its column headers must still be relabelled.
        Dim form = StartForm()
        ChooseItalian(form)
        Assert.Equal({"Parametro", "Valore", "Unità"}, form.lsv_ConfigReport.Columns.Cast(Of ColumnHeader).Select(Function(c) c.Text))
        Assert.Empty(form.lsv_ConfigReport.Items)
    End Sub

    <Fact>
    Public Sub ModeButtonSwitchesTheMessageTheTitleAndTheControls()
        WriteLastConfig(3, 0)
        Dim form = StartForm()
        ' StartForm leaves the mode box unchecked, so the form starts in base mode with these
        ' controls disabled.
        Assert.False(form.but_LoadXml.Enabled Or form.but_ProgramModule.Enabled Or form.lsv_ConfigReport.Enabled)
        form.ckb_AdvancedMode.Checked = True
        Assert.EndsWith("(advanced)", form.Text)
        Assert.Equal("Base", form.ckb_AdvancedMode.Text)
        Assert.StartsWith("Advanced mode", form.txb_Message.Text)
        Assert.True(form.but_LoadXml.Enabled And form.but_ProgramModule.Enabled And form.lsv_ConfigReport.Enabled)
        form.ckb_AdvancedMode.Checked = False
        Assert.EndsWith("(base)", form.Text)
        Assert.StartsWith("Base mode", form.txb_Message.Text)
        ' The report list is not checked again after returning to base mode. Only the two buttons
        ' are.
        Assert.False(form.but_LoadXml.Enabled Or form.but_ProgramModule.Enabled)
    End Sub

    <Fact>
    Public Sub LoadXmlShowsTheReportAndAFileThatDoesNotLoadGivesAnError()
        Dim loaded As String = Path.Combine(Folder, "loaded.xml")
        ' The saved configuration goes to loaded.xml rather than _LastConfig.xml. Loading it is
        ' the only way the report gets filled. Power 1 is expected to read 100.
        WriteLastConfig(2, 1, loaded)
        Dim form = StartOn(True)
        AnswerFile(form.OpenFileDialog1, loaded)
        form.but_LoadXml.PerformClick()
        Assert.Equal("Radio channel=2, Baud rate=19200, Output power=100", ReportRows(form))
        Assert.True(form.lsv_ConfigReport.Enabled And form.but_ProgramModule.Enabled And form.but_Wizard.Enabled)
        Assert.Equal("loaded.xml", form.lbl_XmlFileName.Text)
        Assert.Equal("Saved", form.txb_ConfigDescription.Text)

        ' A truncated document. After the error box is answered OK, the report must still show the
        ' earlier load.
        File.WriteAllText(loaded, "<ConfigReport><Parameters>")
        AnswerFile(form.OpenFileDialog1, loaded)
        AnswerMessage(DialogResult.OK)
        form.but_LoadXml.PerformClick()
        Assert.Equal({"The file cannot be loaded"}, Messages)
        Assert.Equal("Radio channel=2, Baud rate=19200, Output power=100", ReportRows(form))
    End Sub

    <Fact>
    Public Sub SaveAsAsksForAnEmptyDescriptionRefusesAProgramFileAndWritesAReportThatLoadsAgain()
        Dim saved As String = Path.Combine(Folder, "saved.xml")
        WriteLastConfig(3, 0)
        Dim form = StartOn(True)
        ' LastConfig is deleted after start, so the check below proves that the refused save did
        ' not write it.
        File.Delete(LastConfig)
        form.txb_ConfigDescription.Text = ""
        ' The first box asks about the empty description and is answered Yes. In the save dialog,
        ' a second box is queued for the refusal. The program's own file name is typed first, then
        ' saved.xml into the same dialog's fields.
        AnswerMessage(DialogResult.Yes)
        Answer("DialogForm", Sub(shown)
                                 AnswerMessage(DialogResult.OK)
                                 TypeFile(form.SaveFileDialog1, LastConfig)
                                 TypeFile(form.SaveFileDialog1, saved)
                             End Sub)
        form.but_SaveAs.PerformClick()
        Assert.Equal({"The description is empty. Save anyway?", "This name belongs to the program: choose another one"}, Messages)
        Assert.False(File.Exists(LastConfig))
        Assert.Equal("saved.xml", form.lbl_XmlFileName.Text)

        ' The channel is changed before reloading, so getting 3 back proves saved.xml holds the
        ' values from the save.
        form.cbx_RadioChannel.SelectedItem = "1"
        AnswerFile(form.OpenFileDialog1, saved)
        form.but_LoadXml.PerformClick()
        Assert.Equal("Radio channel=3, Baud rate=19200, Output power=10", ReportRows(form))
    End Sub

    <Fact>
    Public Sub WizardInAdvancedModeForcesTheRouteValuesAndHidesLockedValues()
        WriteLastConfig(3, 0)
        Dim form = StartOn(True)
        form.but_Wizard.PerformClick()
        Assert.Equal({"Long range"}, form.cbx_Step.Items.Cast(Of String))
        form.but_Next.PerformClick()
        Assert.Equal("Baud rate", form.lbl_Step.Text)
        ' The step opens on 9600 even though the report holds 19200 for S210.
        Assert.Equal("9600", form.cbx_Step.Text)
        form.cbx_Step.SelectedItem = "57600"
        form.but_Next.PerformClick()
        Assert.Equal({"1", "2", "3"}, form.cbx_Step.Items.Cast(Of String))
        Assert.True(form.but_End.Visible)
        form.but_Back.PerformClick()
        ' After Back, S200 reads 1 although the saved report had 3, and the 57600 choice is kept.
        Assert.Equal(1, form.GetRegisterValue("S200"))
        Assert.Equal("57600", form.cbx_Step.Text)
        form.but_Next.PerformClick()
        form.cbx_Step.SelectedItem = "2"
        form.but_End.PerformClick()
        ' Power is expected to read 500 even though the saved report had 0.
        Assert.Equal("Radio channel=2, Baud rate=57600, Output power=500", ReportRows(form))
        Assert.Equal("Wizard configuration", form.lbl_XmlFileName.Text)
    End Sub

    <Fact>
    Public Sub WizardShowsEndOnARouteOfOneStepAndSelectsNothingWhenEveryValueIsLocked()
        WriteLastConfig(3, 0)
        Dim form = StartOn(True)
        ' Field reads the private m_Config through reflection, walking up base types until the
        ' field is found.
        Dim config As RfToolConfig = Field(form, "m_Config")
        Dim channel = config.GetRegisterByName("S200")
        For i = 0 To 2
            ' The first three channel values get the lock conditions of the fourth. The test's
            ' name holds that every value then counts as locked.
            channel.PossibleValues(i).LockConditions = channel.PossibleValues(3).LockConditions
        Next
        ' Route 0 is cut down to its second step alone. Next then lands on that step, which is
        ' also the last one.
        config.WizardRoutes(0).WizardSteps = {config.WizardRoutes(0).WizardSteps(1)}
        form.but_Wizard.PerformClick()
        form.but_Next.PerformClick()
        Assert.Equal("Radio channel", form.lbl_Step.Text)
        Assert.Empty(form.cbx_Step.Items)
        Assert.True(form.but_End.Visible)
    End Sub

    <Fact>
    Public Sub WizardInBaseModeRunsTheLastRouteFromTheCurrentReport()
        Using radio = PtyPort.RadioModule("S200=3", "S210=1", "S220=2")
            Dim form = StartOn(False)
            form.but_RetrieveModule.PerformClick()
            form.but_Wizard.PerformClick()
            ' In base mode the wizard opens straight on the output power step, with no route to
            ' choose.
            Assert.Equal("Output power", form.lbl_Step.Text)
            Assert.Equal("500", form.cbx_Step.Text)
            form.but_Next.PerformClick()
            Assert.Equal({"1", "2", "3"}, form.cbx_Step.Items.Cast(Of String))
            Assert.Equal("3", form.cbx_Step.Text)
            form.cbx_Step.SelectedItem = "1"
            form.but_End.PerformClick()
            Assert.Equal("Radio channel=1, Baud rate=19200, Output power=500", ReportRows(form))
        End Using
    End Sub

    <Fact>
    Public Sub RadioChannelComboListsTheUnlockedChannelsAndChangesTheReport()
        WriteLastConfig(3, 2)
        Dim form = StartOn(True)
        ' S200 has at least four possible values (the test above reads index 3), yet the combo
        ' lists three.
        Assert.Equal({"1", "2", "3"}, form.cbx_RadioChannel.Items.Cast(Of String))
        form.cbx_RadioChannel.SelectedItem = "1"
        Assert.Equal("Radio channel=1, Baud rate=19200, Output power=500", ReportRows(form))
    End Sub

    <Fact>
    Public Sub CompanyLogoOpensTheBrowserAtTheWebAddress()
        Dim form = StartForm()
        Dim output As New StringWriter
        Dim console As TextWriter = System.Console.Out
        System.Console.SetOut(output)
        Try
            ' OnClick is protected and PictureBox has no PerformClick, so it is invoked through
            ' reflection. The InternetExplorer class shown writes the address it navigates to on
            ' Console.Out, which is redirected here.
            form.pcb_CompanyLogo.GetType.GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form.pcb_CompanyLogo, {EventArgs.Empty})
        Finally
            ' The writer is restored in Finally, so a failed click does not leave later output
            ' going to the StringWriter.
            System.Console.SetOut(console)
        End Try
        Assert.Equal("www.ralverex.com/en", output.ToString.Trim)
    End Sub

    <Fact>
    Public Sub ExitAsksThenSavesTheReportAndPreferencesThatTheNextStartReads()
        WriteLastConfig(3, 0)
        Dim form = StartOn(True)
        ChooseItalian(form)
        ' The last listed port is chosen. Its name is read back after the restart.
        form.cbx_ComPort.SelectedIndex = form.cbx_ComPort.Items.Count - 1
        Dim port As String = form.cbx_ComPort.Text
        form.cbx_RadioChannel.SelectedItem = "1"
        AnswerMessage(DialogResult.No)
        form.but_Exit.PerformClick()
        ' Answering No keeps the form open.
        Assert.True(form.Visible)
        AnswerMessage(DialogResult.Yes)
        form.but_Exit.PerformClick()
        ' Both questions are in Italian, so the exit prompt follows the language choice.
        Assert.Equal({"Uscire da RF Tool?", "Uscire da RF Tool?"}, Messages)
        Assert.True(form.IsDisposed, form.Visible & " " & form.Text)

        ' The disposed default instance makes My.Forms build a new form. That form reads what the
        ' exit wrote.
        form = StartForm()
        Assert.Equal("Canale radio=1, Velocità=19200, Potenza in uscita=10", ReportRows(form))
        Assert.Equal(port, form.cbx_ComPort.Text)
    End Sub
End Class
