Imports System.Reflection

''' <summary>
''' Starts the program's main form beside its data files, and answers its modal windows (message
''' boxes, file dialogs, LanguageForm) as a user would, from a timer on the form's thread.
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
    ''' Runs action on the next window that opens over the main form.
    ''' </summary>
    Public Sub Answer(ByVal action As Action(Of Form))
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                For Each shown As Form In Application.OpenForms
                    If Not TypeOf shown Is RfToolForm AndAlso shown.Visible Then
                        timer.Dispose()
                        action(shown)
                        Return
                    End If
                Next
            End Sub
        timer.Start()
    End Sub

    Private Function Field(ByVal owner As Object, ByVal name As String) As Object
        Return owner.GetType.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(owner)
    End Function

    ''' <summary>
    ''' Answers the next message box with reply and keeps its text in Messages.
    ''' </summary>
    Public Messages As New List(Of String)
    Public Sub AnswerMessage(ByVal reply As DialogResult)
        Answer(Sub(box)
                   Messages.Add(CStr(Field(box, "msgbox_text")))
                   box.DialogResult = reply
               End Sub)
    End Sub

    ''' <summary>
    ''' Types fileName into the next file dialog and clicks its Open or Save button.
    ''' </summary>
    Public Sub AnswerFile(ByVal dialog As FileDialog, ByVal fileName As String)
        Answer(Sub(shown)
                   CType(Field(dialog, "fileNameComboBox"), ComboBox).Text = fileName
                   CType(Field(dialog, "openSaveButton"), Button).PerformClick()
               End Sub)
    End Sub

    Public Function ReportRows(ByVal form As RfToolForm) As String
        Dim rows As New List(Of String)
        For Each item As ListViewItem In form.lsv_ConfigReport.Items
            rows.Add(item.Text & "=" & item.SubItems(1).Text)
        Next
        Return String.Join(", ", rows)
    End Function
End Module
