Imports System.Reflection

''' <summary>
''' Starts the program's main form beside its data files, and answers its modal windows (message
''' boxes, file dialogs, LanguageForm) as a user would, from timers on the form's thread.
''' </summary>
Public Module Ui
    Public ReadOnly Folder As String = Path.GetDirectoryName(GetType(RfToolForm).Assembly.Location)

    ''' <summary>
    ''' The program's own instance, the one that its registers' lock conditions read.
    ''' </summary>
    Public Function StartForm() As RfToolForm
        Dim form As RfToolForm = RfTool.My.MyProject.Forms.RfToolForm
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>
    ''' Runs action on the next window of this type (MessageBoxForm, the file dialogs' DialogForm,
    ''' LanguageForm) that opens.
    ''' </summary>
    Public Sub Answer(ByVal typeName As String, ByVal action As Action(Of Form))
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                For Each shown As Form In Application.OpenForms
                    If shown.GetType.Name = typeName AndAlso shown.Visible Then
                        timer.Dispose()
                        action(shown)
                        Return
                    End If
                Next
            End Sub
        timer.Start()
    End Sub

    Public Function Field(ByVal owner As Object, ByVal name As String) As Object
        Dim type As Type = owner.GetType
        While type.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance) Is Nothing
            type = type.BaseType
        End While
        Return type.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(owner)
    End Function

    ''' <summary>
    ''' Answers the next message box with reply and keeps its text in Messages.
    ''' </summary>
    Public Messages As New List(Of String)
    Public Sub AnswerMessage(ByVal reply As DialogResult)
        Answer("MessageBoxForm", Sub(box)
                                     Messages.Add(CStr(Field(box, "msgbox_text")))
                                     box.DialogResult = reply
                                 End Sub)
    End Sub

    ''' <summary>
    ''' Types fileName into the open file dialog and clicks its Open or Save button.
    ''' </summary>
    Public Sub TypeFile(ByVal dialog As FileDialog, ByVal fileName As String)
        CType(Field(dialog, "fileNameComboBox"), ComboBox).Text = fileName
        CType(Field(dialog, "openSaveButton"), Button).PerformClick()
    End Sub

    Public Sub AnswerFile(ByVal dialog As FileDialog, ByVal fileName As String)
        Answer("DialogForm", Sub(shown) TypeFile(dialog, fileName))
    End Sub

    Public Function ReportRows(ByVal form As RfToolForm) As String
        Dim rows As New List(Of String)
        For Each item As ListViewItem In form.lsv_ConfigReport.Items
            rows.Add(item.Text & "=" & item.SubItems(1).Text)
        Next
        Return String.Join(", ", rows)
    End Function
End Module

''' <summary>
''' Runs a command (the radio module's stand-in, or one that never answers) on a pseudo-terminal
''' that the program lists as a serial port, and keeps what it prints to standard error.
''' </summary>
Public Class PtyPort
    Implements IDisposable

    Public Const Name As String = "/dev/ttyUSB7"
    Public ReadOnly Commands As New List(Of String)
    Private ReadOnly m_Socat As Process

    Public Shared Function RadioModule(ByVal ParamArray registers() As String) As PtyPort
        Return New PtyPort("mono " & Path.Combine(Folder, "RadioModule.exe") & " " & String.Join(" ", registers))
    End Function

    Public Sub New(ByVal command As String)
        Dim info As New ProcessStartInfo("socat", "pty,link=" & Name & ",raw,echo=0 EXEC:""" & command & """")
        info.UseShellExecute = False
        info.RedirectStandardError = True
        m_Socat = Process.Start(info)
        AddHandler m_Socat.ErrorDataReceived, Sub(sender, e)
                                                   SyncLock Commands
                                                       If e.Data IsNot Nothing Then Commands.Add(e.Data)
                                                   End SyncLock
                                               End Sub
        m_Socat.BeginErrorReadLine()
        Dim started = Date.Now
        While Not File.Exists(Name) And Date.Now < started.AddSeconds(10)
            Threading.Thread.Sleep(50)
        End While
        If command.StartsWith("mono") Then
            ' An AT command outside configuration mode gets no answer; once it is printed, the
            ' module is listening.
            Using probe As New FileStream(Name, FileMode.Open, FileAccess.Write)
                probe.Write({65, 84, 13}, 0, 3)
            End Using
            While Log() = "" And Date.Now < started.AddSeconds(10)
                Threading.Thread.Sleep(50)
            End While
            Commands.Clear()
        End If
    End Sub

    Public Function Log() As String
        SyncLock Commands
            Return String.Join(" ", Commands)
        End SyncLock
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Process.Start("kill", m_Socat.Id.ToString).WaitForExit()
        m_Socat.WaitForExit()
    End Sub
End Class

''' <summary>
''' Each test starts the form afresh and leaves no files that the program writes at exit.
''' </summary>
Public MustInherit Class FormTest
    Implements IDisposable

    Protected ReadOnly LastConfig As String = Path.Combine(Folder, "_LastConfig.xml")
    Protected ReadOnly PreferencesFile As String = Path.Combine(Folder, "_Preferences.xrf")

    Public Sub New()
        Messages.Clear()
        DeleteWrittenFiles()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        RfTool.My.MyProject.Forms.RfToolForm.Dispose()
        DeleteWrittenFiles()
    End Sub

    Private Sub DeleteWrittenFiles()
        For Each written In Directory.GetFiles(Folder, "*.xml")
            File.Delete(written)
        Next
        File.Delete(PreferencesFile)
    End Sub

    ''' <summary>
    ''' The form started in base or advanced mode, with the pseudo-terminal's port chosen when it is there.
    ''' </summary>
    Protected Shared Function StartOn(ByVal advanced As Boolean) As RfToolForm
        Dim form = StartForm()
        form.cbx_ComPort.SelectedItem = PtyPort.Name
        form.ckb_AdvancedMode.Checked = advanced
        Return form
    End Function

    Protected Sub WriteLastConfig(ByVal channel As Integer, ByVal power As Integer, Optional ByVal fileName As String = Nothing)
        File.WriteAllText(If(fileName, LastConfig), "<ConfigReport><Description>Saved</Description><Parameters>" &
            "<Parameter><Name>S200</Name><Value>" & channel & "</Value></Parameter>" &
            "<Parameter><Name>S210</Name><Value>1</Value></Parameter>" &
            "<Parameter><Name>S220</Name><Value>" & power & "</Value></Parameter></Parameters></ConfigReport>")
    End Sub

End Class
