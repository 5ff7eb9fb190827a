<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class FormTests
    Implements IDisposable

    Private ReadOnly LastConfig As String = Path.Combine(Folder, "_LastConfig.xml")
    Private ReadOnly PreferencesFile As String = Path.Combine(Folder, "_Preferences.xrf")

    Public Sub New()
        Messages.Clear()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        RfTool.My.MyProject.Forms.RfToolForm.Dispose()
        File.Delete(LastConfig)
        File.Delete(PreferencesFile)
    End Sub

    Private Sub WriteLastConfig(ByVal channel As Integer, ByVal power As Integer)
        File.WriteAllText(LastConfig, "<ConfigReport><Description>Saved</Description><Parameters>" &
            "<Parameter><Name>S200</Name><Value>" & channel & "</Value></Parameter>" &
            "<Parameter><Name>S210</Name><Value>1</Value></Parameter>" &
            "<Parameter><Name>S220</Name><Value>" & power & "</Value></Parameter></Parameters></ConfigReport>")
    End Sub

    <Fact>
    Public Sub StartShowsTitleAndLastReport()
        WriteLastConfig(3, 0)
        Dim form = StartForm()
        Assert.StartsWith("RF Tool 01.00.00", form.Text)
        Assert.EndsWith("(base)", form.Text)
        Assert.Equal("Radio channel=3, Baud rate=19200, Output power=10", ReportRows(form))
        Assert.Equal("Saved", form.txb_ConfigDescription.Text)
        Assert.Equal("Retrieve", form.but_RetrieveModule.Text)
        Assert.NotEmpty(form.cbx_ComPort.Items)
    End Sub
End Class
