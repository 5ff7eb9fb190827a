<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class StartTests
    Inherits FormTest

    <Fact>
    Public Sub StartShowsTitleAndLastReport()
        ' The form finds this saved report at start, so the report, description and title have
        ' known values.
        WriteLastConfig(3, 0)
        Dim form = StartForm()
        Assert.StartsWith("RF Tool 01.00.00", form.Text)
        Assert.EndsWith("(base)", form.Text)
        ' These rows are what S200=3, S210=1 and S220=0 are expected to display.
        Assert.Equal("Radio channel=3, Baud rate=19200, Output power=10", ReportRows(form))
        Assert.Equal("Saved", form.txb_ConfigDescription.Text)
        Assert.Equal("Retrieve", form.but_RetrieveModule.Text)
        Assert.NotEmpty(form.cbx_ComPort.Items)
    End Sub
End Class

Public Class ModuleTests
    Inherits FormTest

    ''' <summary>
    ''' Pixel (8, 8) of the LED image is sampled. Colors are compared through ToArgb because Color
    ''' equality also compares the name, and a pixel from GetPixel never equals the named
    ''' Color.Lime.
    ''' </summary>
    Private Shared Function LedColor(ByVal form As RfToolForm) As Drawing.Color
        Return CType(form.pcb_Led.Image, Drawing.Bitmap).GetPixel(8, 8)
    End Function

    <Fact>
    Public Sub RetrieveReadsTheModuleFromTheChosenPort()
        ' The PtyPort constructor waits until the module is listening and then clears its log, so
        ' the log holds only the form's own commands.
        Using radio = PtyPort.RadioModule("S200=2", "S210=1", "S220=0")
            Dim form = StartOn(False)
            form.but_RetrieveModule.PerformClick()
            ' Retrieving enters configuration mode, dumps the registers and reads the version. No
            ' ATO is expected.
            Assert.Equal("+++ AT/S AT/V", radio.Log())
            Assert.Equal("Radio channel=2, Baud rate=19200, Output power=10", ReportRows(form))
            Assert.Equal("Radio module stand-in 1.0", form.txb_Message.Text)
            Assert.Equal(Drawing.Color.Lime.ToArgb, LedColor(form).ToArgb)
            Assert.True(form.but_ProgramModule.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ProgramInBaseModeWritesTheSafeValueThenTheCurrentValuesButNotTheBaudRate()
        Using radio = PtyPort.RadioModule("S200=2", "S210=1", "S220=1")
            Dim form = StartOn(False)
            form.but_RetrieveModule.PerformClick()
            form.cbx_RadioChannel.SelectedItem = "3"
            ' Clearing the log drops the retrieve exchange, so only the programming commands
            ' remain.
            radio.Commands.Clear()
            form.but_ProgramModule.PerformClick()
            ' Channel 3 was chosen above. S220 goes to 0 first, S200 is written, S220 returns to
            ' its current 1, and then ATO follows. S210 is never sent.
            Assert.Equal("+++ ATS220=0 ATS200=3 ATS220=1 ATO", radio.Log())
            Assert.Equal("Module programmed", form.txb_Message.Text)
            Assert.Equal(Drawing.Color.Lime.ToArgb, LedColor(form).ToArgb)
        End Using
    End Sub

    <Fact>
    Public Sub ProgramInAdvancedModeResetsThenWritesEveryRegisterAndFollowsTheBaudRate()
        WriteLastConfig(3, 0)
        Using radio = PtyPort.RadioModule("S200=1", "S210=0", "S220=1")
            Dim form = StartOn(True)
            form.but_ProgramModule.PerformClick()
            ' The module is reset first, then every register of the saved report (3, 1, 0) is
            ' written, then ATO.
            Assert.Equal("+++ ATR ATS200=3 ATS210=1 ATS220=0 ATO", radio.Log())
            ' After programming, the port's speed is expected to follow S210=1.
            Assert.Equal(19200, form.SerialPort.BaudRate)
            Assert.Equal("Module programmed", form.txb_Message.Text)
            Assert.Equal(Drawing.Color.Lime.ToArgb, LedColor(form).ToArgb)
        End Using
    End Sub

    <Fact>
    Public Sub NoModuleOnThePortTurnsTheLedRed()
        WriteLastConfig(3, 0)
        ' The command runs on the pseudo-terminal but never answers, so every exchange finds no
        ' module.
        Using silent As New PtyPort("sleep 600")
            Dim form = StartOn(True)
            form.but_RetrieveModule.PerformClick()
            Assert.Equal("Module not found", form.txb_Message.Text)
            Assert.Equal(Drawing.Color.Red.ToArgb, LedColor(form).ToArgb)
            form.but_ProgramModule.PerformClick()
            Assert.Equal("Module not found", form.txb_Message.Text)
            Assert.Equal(Drawing.Color.Red.ToArgb, LedColor(form).ToArgb)

            ' The port is unplugged while the first baud rate waits, so it cannot be reopened at
            ' the next one.
            Dim unplug As New Timer With {.Interval = 100}
            AddHandler unplug.Tick, Sub()
                                        ' Disposing the timer inside its own handler makes it fire
                                        ' only once.
                                        unplug.Dispose()
                                        File.Delete(PtyPort.Name)
                                    End Sub
            unplug.Start()
            form.but_RetrieveModule.PerformClick()
            Assert.Equal("Module not found", form.txb_Message.Text)
            Assert.Equal(Drawing.Color.Red.ToArgb, LedColor(form).ToArgb)
        End Using
    End Sub

    <Fact>
    Public Sub ARegisterThatTheModuleRefusesStopsProgramming()
        WriteLastConfig(3, 0)
        Using radio = PtyPort.RadioModule("S200=1", "S210=0")
            Dim form = StartOn(True)
            form.but_ProgramModule.PerformClick()
            Assert.Equal("Register not programmed: S220 (Output power)", form.txb_Message.Text)
            Assert.Equal(Drawing.Color.Red.ToArgb, LedColor(form).ToArgb)
            ' Programming stops at the refusal, so the module is never told to leave configuration
            ' mode.
            Assert.DoesNotContain("ATO", radio.Log())
        End Using
    End Sub
End Class
