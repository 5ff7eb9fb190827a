' Builds a set of register values for a radio module and writes it to the module over a serial
' port with AT commands. The values come from an XML report file, from a wizard of routes and
' steps described by the global XML configuration, or from reading the module itself, and they
' live in each Register's CurrentValue inside m_Config. The wizard and the module read write
' registers, and FillConfigReportFromRegisters copies them into m_ConfigReport for display and
' saving. Programming first finds the module by sending "+++" at each candidate baud rate, then
' sends one "AT<name>=<value>" per register and ends with ATO. Replies reach m_LastAnswer through
' the DataReceived handler, and the Transmit loops poll it while pumping events until Timer1 turns
' itself off. m_Busy guards the long serial operations, and m_ComboValueList is shared by the
' wizard step combo and the radio channel combo.
Imports System.IO.Ports

Public Class RfToolForm
    ''' <summary>
    ''' Base window title with the version, captured once in Load; UpdateTitle does nothing until it
    ''' is set, and afterwards builds every title from it.
    ''' </summary>
    Private m_FormTitle As String

    'Impostazioni modificate dall'utente
    Private m_Preferences As Preferences

    Private m_SuccessfulSerialPortName As String
    ''' <summary>
    ''' Maps message tags to text in the current language. SetLanguage rebuilds it, and
    ''' GetTranslatedText falls back to the tag itself when a key is missing.
    ''' </summary>
    Private m_Dictionary As New Dictionary(Of String, String)

    ''' <summary>
    ''' Name and value pairs shown in the report list, saved to XML and loaded from XML; it stays in
    ''' step with the registers through FillConfigReportFromRegisters and
    ''' FillRegistersFromConfigReport.
    ''' </summary>
    Private m_ConfigReport As ConfigReport
    ''' <summary>
    ''' Set to True when a report loads from a file or is filled from the registers; together with
    ''' lsv_ConfigReport.Enabled it decides whether Save, Program and Wizard are enabled.
    ''' </summary>
    Private m_IsReportValid As Boolean
    ''' <summary>
    ''' True after a successful read from the module. UpdateConfigReport clears it, so any later
    ''' edit of the report drops it, and in base mode it alone enables the report controls.
    ''' </summary>
    Private m_ConfigReceived As Boolean

    ''' <summary>
    ''' Global configuration deserialized from the read-only factory file: Setup, Registers and
    ''' WizardRoutes. The CurrentValue of its registers is the working state of the whole form.
    ''' </summary>
    Private m_Config As RfToolConfig

    ''' <summary>
    ''' Index into m_Config.WizardRoutes of the route chosen on the wizard's first page; it is kept
    ''' between wizard runs and clamped in OnStepFirst.
    ''' </summary>
    Private m_WizardRouteIndex As Integer
    ''' <summary>
    ''' -1 means the route selection page; any other value is an index into the chosen route's
    ''' WizardSteps.
    ''' </summary>
    Private m_CurrentStepIndex As Integer
    ''' <summary>
    ''' FillComboRadioChannel also clears and refills this list, so it always matches whichever
    ''' combo was filled last.
    ''' </summary>
    Private m_ComboValueList As List(Of Integer) 'Lista dei valori numerici delle voci della combo attuale
    Private m_ComboIndexList As List(Of Integer) 'Lista degli incrementi nelle voci della combo attuale
    Private m_ComboCommentList As List(Of String) 'Lista dei commenti delle voci della combo attuale
    ''' <summary>
    ''' Message text and colour saved when the wizard page opens, and restored when Back leaves the
    ''' route page for the report page.
    ''' </summary>
    Private m_MessageSaved As String
    Private m_MessageSavedTextColor As Color

    ''' <summary>
    ''' Set to Me in the constructor, so code holding the class can reach this instance.
    ''' </summary>
    Public theForm As RfToolForm

    ''' <summary>
    ''' One entry per Language section of the language file; the order of m_Languages gives the item
    ''' indices of the language dialog's combo.
    ''' </summary>
    Private Structure Language
        Dim Code As String
        Dim Name As String
    End Structure
    Private m_Languages As New List(Of Language)
    ''' <summary>
    ''' Set just before the code selects a radio channel, so the change handler skips exactly that
    ''' one event instead of writing S200 back and rebuilding the report.
    ''' </summary>
    Private m_IgnoreComboRadioChannelSelectedIndexChanged As Boolean

    ''' <summary>
    ''' Set by BusyBegin and cleared by BusyEnd; click handlers return at once while it is set,
    ''' because the serial loops pump events and could otherwise start a second operation.
    ''' </summary>
    Private m_Busy As Boolean
    Dim RFExist As Boolean = False
    Private SetBaudRate As New ArrayList

    ''' <summary>
    ''' New Byte(256) gives indices 0 to 256. The string form of Transmit copies each command into
    ''' this buffer before the byte form sends it.
    ''' </summary>
    Private gBufferTx() As Byte = New Byte(256) {}
    Private gBufferRx() As Byte = New Byte(128) {}
    Private gRxCounter As Short

    ''' <summary>
    ''' First two characters of the latest reply, for example "OK" or "ER". The DataReceived handler
    ''' writes it, and each send clears it before it writes.
    ''' </summary>
    Private m_LastAnswer As String
    ''' <summary>
    ''' While True, the DataReceived handler leaves incoming bytes in the port buffer, so
    ''' TransmitAndReceive can collect the whole reply with ReadExisting.
    ''' </summary>
    Private m_DisableRxEvent As Boolean

    ''' <summary>
    ''' Sent without a carriage return at each candidate baud rate; an OK reply means the module
    ''' answered at that rate and is now in command mode.
    ''' </summary>
    Private Const CONFIG_MODE As String = "+++"
    Private Const GENERAL_AT As String = "AT"
    Private Const AT_ALL_DEFAULT As String = "ATR" 'Imposta tutti i valori standard (anche baudrate)
    Private Const AT_OPERATING_MODE As String = "ATO"
    Private Const AT_FIRMWARE_VERSION As String = "AT/V"
    Private Const AT_REGISTER_STATUS As String = "AT/S"

    ''' <summary>
    ''' Interval of Timer1 for one send attempt of Transmit; the string form can make up to three
    ''' attempts.
    ''' </summary>
    Private Const RX_TIMEOUT_MS As Int32 = 250

    ''' <summary>
    ''' Both group boxes are moved to this point when shown, so the wizard and report pages take the
    ''' same place on the form.
    ''' </summary>
    Private Const LOC_GROUPBOX_X As Int32 = 12
    Private Const LOC_GROUPBOX_Y As Int32 = 103

    Private Const SIZE_FORM_X As Int32 = 400
    Private Const SIZE_FORM_Y As Int32 = 436

    ''' <summary>
    ''' Resolved by FullPath against the application folder; SaveFileDialog1_FileOk refuses all four
    ''' names as save targets.
    ''' </summary>
    Private Const GLOBALCONFIG_FILENAME As String = "_RfToolCnf.xrf"
    Private Const LANGUAGES_FILENAME As String = "_Language.xrf"
    Private Const PREFERENCES_FILENAME As String = "_Preferences.xrf"
    Private Const LASTCONFIG_FILENAME As String = "_LastConfig.xml"

    ''' <summary>
    ''' Ok also covers an ER reply when the caller accepts any answer; Timeout covers silence, a
    ''' closed port and repeated ER replies in the string form.
    ''' </summary>
    Private Enum TransmitResult
        Ok
        Er
        Timeout
    End Enum

    'in:FileName solo il nome del file senza path
    'out: full path (path applicazione + filename passato)
    Private Function FullPath(ByVal FileName As String) As String
        ' For example, a folder "C:\App" and "_Language.xrf" give "C:\App\_Language.xrf".
        Return My.Application.Info.DirectoryPath & "\" & FileName
    End Function

    'Ritorna il valore corrente di un registro Digi
    Public Function GetRegisterValue(ByVal RegisterName As String) As Integer
        Return m_Config.GetRegisterByName(RegisterName).CurrentValue
    End Function

    ''' <summary>
    ''' Returns True when an operation is already running, so the caller returns. Otherwise it sets
    ''' the flag and the wait cursor and falls through to VB's default return value, False. Each
    ''' path that got False must end with BusyEnd.
    ''' </summary>
    Private Function BusyBegin() As Boolean
        If m_Busy Then
            Return True
        Else
            m_Busy = True
            Me.Cursor = Cursors.WaitCursor
        End If
    End Function

    Private Sub BusyEnd()
        Me.Cursor = Cursors.Default
        m_Busy = False
    End Sub

    ''' <summary>
    ''' The combo lists and the report object are created here, before Load, because Load can reach
    ''' FillComboRadioChannel and DisplayConfigReport.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        theForm = Me
        Me.Size = New Size(SIZE_FORM_X, SIZE_FORM_Y)

        m_ComboValueList = New List(Of Integer)
        m_ComboIndexList = New List(Of Integer)
        m_ComboCommentList = New List(Of String)

        m_ConfigReport = New ConfigReport
    End Sub

    ''' <summary>
    ''' Lists the serial ports with four-character names such as "COM3" first and longer names such
    ''' as "COM12" after them. It uses the combo itself as a scratch list in two passes. It then
    ''' selects the port saved in the preferences.
    ''' </summary>
    Private Sub FillComboSerialPort()
        Dim SelectedIndex As Integer = 0
        Dim PortIndex As Integer
        Dim DeviceName As String

        Dim AllPorts As New List(Of String)
        Dim SerialPorts As New List(Of String)

        'Estrae tutti gli ID delle porte seriali presente nel PC (eliminando un eventuale carattere finale non numerico)
        For Each scannedPort As String In My.Computer.Ports.SerialPortNames
            ' Strips a trailing non-digit, so a name like "COM7x" becomes "COM7" and falls into
            ' the four-character group.
            If Not Char.IsDigit(scannedPort, scannedPort.Length - 1) Then
                DeviceName = scannedPort.Remove(scannedPort.Length - 1, 1)
            Else
                DeviceName = scannedPort
            End If
            AllPorts.Add(DeviceName)
        Next

        'Estrae solo gli ID delle porte seriali native o con hub USB esterno
        For Each DeviceName In AllPorts
            ' Names shorter than four characters match neither this pass nor the later one, so
            ' they never reach the combo.
            If DeviceName.Length = 4 Then
                cbx_ComPort.Items.Add(DeviceName)
            End If
        Next

        'Salva gli ID delle COM native
        For Each DeviceName In cbx_ComPort.Items
            SerialPorts.Add(DeviceName)
        Next

        'Pulisce la lista per separare le COM native da quelle USB
        cbx_ComPort.Items.Clear()

        'Estrae solo gli ID delle porte seriali USB
        For Each DeviceName In AllPorts
            If DeviceName.Length > 4 Then
                cbx_ComPort.Items.Add(DeviceName)
            End If
        Next

        'Salva gli ID delle COM USB dopo quelle native
        For Each DeviceName In cbx_ComPort.Items
            SerialPorts.Add(DeviceName)
        Next

        ' Turning sorting off keeps the insertion order, so the native-first order built above is
        ' what the user sees.
        cbx_ComPort.Sorted = False

        cbx_ComPort.Items.Clear()

        'Scorre le COM (prima quelle native, poi quelle USB) evidenziandone una pre-selezionata
        For Each DeviceName In SerialPorts
            cbx_ComPort.Items.Add(DeviceName)
            ' PortIndex stops counting at the saved port, so SelectedIndex is its position. With
            ' no match the first port is selected.
            If DeviceName = m_Preferences.SerialPortName Then
                SelectedIndex = PortIndex
            Else
                PortIndex = PortIndex + 1
            End If
        Next

        ' A computer without serial ports leaves the combo empty, with nothing to select.
        If cbx_ComPort.Items.Count > 0 Then cbx_ComPort.SelectedIndex = SelectedIndex

        'disabilita la combo COM quando è presente un solo elemento
        If cbx_ComPort.Items.Count = 1 Then
            ' With one port there is nothing to choose; the single port is still selected above
            ' and stored in the preferences by the change handler.
            cbx_ComPort.Enabled = False
        End If
    End Sub

    'Assicura che la config. di fabbrica non sia sovrascritta
    Private Sub CheckProgramFiles()
        ' Sets the read-only attribute on the factory configuration file on each start, so saving
        ' over it from inside the program fails.
        Dim myFile = My.Computer.FileSystem.GetFileInfo(FullPath(GLOBALCONFIG_FILENAME))
        If Not (myFile.Attributes And IO.FileAttributes.ReadOnly) Then
            myFile.Attributes = myFile.Attributes Or IO.FileAttributes.ReadOnly
        End If
    End Sub

    ''' <summary>
    ''' Appends the translated mode label to the base title; for example, base title "Tool 01.02.03"
    ''' in advanced mode becomes "Tool 01.02.03 (" plus the _TitleAdvanced text plus ")".
    ''' </summary>
    Private Sub UpdateTitle()
        If m_FormTitle IsNot Nothing Then
            If ckb_AdvancedMode.Checked Then
                Me.Text = m_FormTitle & " (" & GetTranslatedText("_TitleAdvanced") & ")"
            Else
                Me.Text = m_FormTitle & " (" & GetTranslatedText("_TitleBase") & ")"
            End If
        End If
    End Sub

    ''' <summary>
    ''' The order matters. Preferences come first because ConfigFromXml picks the language from them
    ''' and FillComboSerialPort selects the saved port. The configuration must exist before the last
    ''' report loads, because loading writes into its registers by name.
    ''' </summary>
    Private Sub OneRfWizzForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Control.CheckForIllegalCrossThreadCalls = False 'Necessario, altrimenti le opeazioni su thread paralleli falliscono

        ' Uses the language list before the language dictionary exists, but neither depends on the
        ' other.
        CheckProgramFiles()
        LoadPreferences()
        GetLanguages()
        ConfigFromXml()

        'Titolo dell'applicazione
        If m_Config.Setup.FormTitle IsNot Nothing And m_Config.Setup.FormTitle <> "" Then
            Me.Text = m_Config.Setup.FormTitle
        End If
        ' Each version part is padded to two digits; version 1.2.3 gives "01.02.03".
        Me.Text = Me.Text & " " & My.Application.Info.Version.Major.ToString("00") & "." & My.Application.Info.Version.Minor.ToString("00") & "." & My.Application.Info.Version.Build.ToString("00")
        m_FormTitle = Me.Text
        UpdateTitle()

        'Logo nella barra del titolo
        If m_Config.Setup.CompanyLogoFileName IsNot Nothing And m_Config.Setup.CompanyLogoFileName <> "" Then
            pcb_CompanyLogo.Image = Bitmap.FromFile(m_Config.Setup.CompanyLogoFileName)
        End If
        If m_Config.Setup.PanelLogoColorName IsNot Nothing And m_Config.Setup.PanelLogoColorName <> "" Then
            pan_CompanyLogo.BackColor = Color.FromName(m_Config.Setup.PanelLogoColorName)
        End If

        'Link del logo
        If m_Config.Setup.WebURL Is Nothing Or m_Config.Setup.WebURL = "" Then
            ' With no address in the setup, a fixed default address is used for the logo tooltip
            ' and link.
            m_Config.Setup.WebURL = "www.ralverex.com"
        End If

        FillComboSerialPort()

        ' The report saved at the last close, when it was valid, is loaded again here; on failure
        ' the form starts with no valid report.
        If LoadConfigReportFromXmlFile(FullPath(LASTCONFIG_FILENAME)) Then
            'Carica l'ultima config. valida trovata sul PC
            DisplayConfigReport()
        End If

        ShowReportPage()

        ' In advanced mode with no valid report the wizard opens at once, because the report page
        ' would have nothing to show.
        If ckb_AdvancedMode.Checked Then
            'Modalità normale
            If Not m_IsReportValid Then
                StartWizard()
            End If
        Else
            'Modalità semplificata
            ConfigReportEnable(False)
        End If
        UpdateControlsEnable()

        ' Final state of the report controls: enabled only in advanced mode with a valid report;
        ' base mode waits for a read from the module.
        ConfigReportEnable(ckb_AdvancedMode.Checked And m_IsReportValid)
    End Sub

    '******************************************
    Private Sub LoadPreferences()
        ' The default object is created before deserializing, so a missing or unreadable file
        ' still leaves preferences in place, with the language forced to ENG.
        m_Preferences = New Preferences

        Dim serializer As New Xml.Serialization.XmlSerializer(m_Preferences.GetType) 'costruisce descrittore serializzazione
        Try
            Using textReader As New System.IO.StreamReader(FullPath(PREFERENCES_FILENAME)) 'apre il file in lettura
                m_Preferences = serializer.Deserialize(textReader) 'deserializza il contenuto
            End Using
        Catch ex As Exception
            m_Preferences.LanguageCode = "ENG"
        End Try
    End Sub
    '******************************************

    Private Sub ConfigFromXml()
        ' Nothing here catches errors, so a missing or unreadable configuration file raises out of
        ' Load.
        Dim serializer As Xml.Serialization.XmlSerializer 'serializza e legge da file xml

        Dim textReader As System.IO.StreamReader 'Legge da file
        m_Config = New RfToolConfig
        serializer = New Xml.Serialization.XmlSerializer(m_Config.GetType) 'costruisce descrittore serializzazione
        textReader = New System.IO.StreamReader(FullPath(GLOBALCONFIG_FILENAME)) 'apre il file in lettura
        m_Config = serializer.Deserialize(textReader) 'deserializza il contenuto
        textReader.Close()

        ' Builds the dictionary from the saved language; GetTranslatedText returns the tags
        ' themselves until this has run.
        SetLanguage(m_Preferences.LanguageCode)
    End Sub

    ''' <summary>
    ''' Closing asks for confirmation. Yes saves the last valid report and the preferences; No
    ''' cancels the close and saves nothing.
    ''' </summary>
    Private Sub OneRfWizzForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If MsgBox(GetTranslatedText("_CancelConfirm"), MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2) = MsgBoxResult.Yes Then
            If m_IsReportValid Then
                SaveConfigReport(FullPath(LASTCONFIG_FILENAME))
            End If
        Else
            e.Cancel = True
            Exit Sub
        End If
        SavePreferences()
    End Sub

    Private Sub but_Exit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles but_Exit.Click
        Me.Close()
    End Sub

    'Ricerca la traduzione disponibile nella lingua preselezionata (dizionario corrente)
    'Se non ne trova alcuna, ritorna il testo stesso
    Private Function GetTranslatedText(ByVal Text As String) As String
        ' A known key returns its translation, and any other text comes back unchanged; for
        ' example, "COM3" is not a key and is returned as it is.
        If Text Is Nothing Then
            Return Nothing
        End If

        If m_Dictionary.ContainsKey(Text) Then
            Return m_Dictionary(Text)
        End If

        Return Text
    End Function

    ''' <summary>
    ''' Reads the Code and Name of each Language section in file order into m_Languages, which the
    ''' language dialog uses by index.
    ''' </summary>
    Private Sub GetLanguages()
        Dim myLangReader As XmlLanguageReader
        Dim myLang As Language

        myLangReader = New XmlLanguageReader(FullPath(LANGUAGES_FILENAME))

        m_Languages.Clear()
        While myLangReader.GoToSection("Language")
            myLang = New Language
            myLang.Code = myLangReader.GetAttribute("Code")
            myLang.Name = myLangReader.GetAttribute("Name")
            m_Languages.Add(myLang)
        End While

        myLangReader.Close()
    End Sub

    'Carica un dizionario che contiene tutti i messaggi della lingua desiderata
    Private Sub SetLanguage(ByVal LanguageCode As String)

        ' Clears the dictionary and loads each Message element of the section whose Code matches,
        ' keyed by its Tag. An unknown code leaves the dictionary empty, so every text shows its
        ' tag. A Tag repeated within a section makes Dictionary.Add throw.
        Dim myLangReader As XmlLanguageReader
        myLangReader = New XmlLanguageReader(FullPath(LANGUAGES_FILENAME))

        If m_Dictionary.Count <> 0 Then m_Dictionary.Clear()

        If myLangReader.GoToSection("Language", "Code", LanguageCode) Then
            While myLangReader.ReadNextElement("Message")
                m_Dictionary.Add(myLangReader.GetAttribute("Tag"), myLangReader.ReadElementString)
            End While
        End If

        myLangReader.Close()

        'Cambia la lingua a tutti i controlli Wizard, ConfigReport, e Protocol aventi un Tag non nullo e diverso da string.Empty
        For Each current As Control In Me.Controls
            ' Only direct children of the form and of the two group boxes are retranslated, and
            ' only those with a non-empty Tag.
            If current.Tag IsNot Nothing And current.Tag <> String.Empty Then
                current.Text = GetTranslatedText(current.Tag)
            End If
        Next
        For Each current As Control In gbx_ConfigReport.Controls
            If current.Tag IsNot Nothing And current.Tag <> String.Empty Then
                current.Text = GetTranslatedText(current.Tag)
            End If
        Next
        For Each current As Control In gbx_Wizard.Controls
            If current.Tag IsNot Nothing And current.Tag <> String.Empty Then
                current.Text = GetTranslatedText(current.Tag)
            End If
        Next

        but_Back.Text = "< " & but_Back.Text
        but_Next.Text &= " >"

        UpdateTitle()
    End Sub

    ''' <summary>
    ''' Ignored while busy. The dialog combo lists names in m_Languages order, so its selected index
    ''' picks the code directly. A changed language rebuilds the visible page: the report and
    ''' channel combo, or the current wizard step through OnStep.
    ''' </summary>
    Private Sub but_Tongue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles but_Tongue.Click
        If m_Busy Then Return

        'Dichiarazione variabili e costruzione finestra
        Dim i As Integer
        Dim myLanguageForm As New LanguageForm
        myLanguageForm.Text = GetTranslatedText(myLanguageForm.Text)

        'Cambia la lingua al titolo della finestra e a ogni controllo che abbia l'attributo Tag non nullo
        For Each current As Control In myLanguageForm.Controls
            If current.Tag IsNot Nothing Then current.Text = GetTranslatedText(current.Tag)
        Next

        'Inserisce la lista delle lingue nella combo e preseleziona quella corrente
        For i = 0 To m_Languages.Count - 1
            myLanguageForm.cbx_Language.Items.Add(m_Languages(i).Name)
            ' Preselects the current language; with no match the combo starts with no selection.
            If m_Languages(i).Code = m_Preferences.LanguageCode Then
                myLanguageForm.cbx_Language.SelectedIndex = i
            End If
        Next
        'Mostra la finestra e attende risposta
        If myLanguageForm.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim NewLanguageCode = m_Languages(myLanguageForm.cbx_Language.SelectedIndex).Code
            If NewLanguageCode <> m_Preferences.LanguageCode Then
                m_Preferences.LanguageCode = NewLanguageCode
                SetLanguage(NewLanguageCode)
                If gbx_ConfigReport.Visible Then
                    UpdateConfigReport(False)
                    FillComboRadioChannel()
                Else
                    OnStep(True)
                End If
            End If
        End If
    End Sub

    '******************************************
    'Imposta il baudrate alla seriale      
    '******************************************
    Private Function SerialPortSetBaudRate(ByVal NewBaudrate As String) As Boolean
        ' The port is closed before the rate changes and then reopened; the result is whether the
        ' reopen succeeded. The text, such as "9600", is converted implicitly to the integer rate.
        If SerialPort.IsOpen Then SerialPort.Close()

        SerialPort.BaudRate = NewBaudrate
        Return TryOpenSerialPort()
    End Function

    Private Function TryBaudRate(ByVal BaudRate As String) As Boolean
        SerialPortSetBaudRate(BaudRate)
        ' Drops bytes received at the previous rate, so they cannot be read as the reply to "+++".
        SerialPort.DiscardInBuffer()

        ' The reopen result is not checked here; a port left closed makes Transmit return Timeout,
        ' so the rate just counts as failed.
        If Transmit(CONFIG_MODE, False) = TransmitResult.Ok Then
            SetLedOrange()
            ShowMessage("_ModuleFoundAt", BaudRate)
            Return True
        End If
        Return False
    End Function

    '******************************************
    'Prova apertura seriale  
    '******************************************
    Private Function TryOpenSerialPort() As Boolean
        ' Any exception from Open, such as a port in use, missing or already open, gives False.
        Try
            SerialPort.Open()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    '************************************************
    'Ricerca del modulo di sistema a diverse velocita'
    '************************************************
    Private Function IsOneRfModulePresent() As Boolean
        ' Tries the S210 default baud rate first and then each other listed rate once, stopping at
        ' the first OK. On success the port stays open at that rate, which ProgramModule and
        ' TransmitAndReceive rely on; on failure it is closed.
        RFExist = False
        Dim Result As Boolean = False
        ShowMessage("_ModuleSearching", "")
        Try
            If TryOpenSerialPort() Then
                'Prova prima il baudrate di default
                Dim reg = m_Config.GetRegisterByName("S210")
                ' GetDefaultValueIndex is a position in PossibleValues, and the Text of that entry
                ' is the baud rate string passed to TryBaudRate.
                If TryBaudRate(reg.PossibleValues(reg.GetDefaultValueIndex).Text) Then
                    Result = True
                Else
                    'Prova tutti gli altri baudrate
                    For i As Integer = 0 To reg.PossibleValues.GetUpperBound(0)
                        ' Skips the default rate, which was already tried above.
                        If i <> reg.GetDefaultValueIndex Then
                            If TryBaudRate(reg.PossibleValues(i).Text) Then
                                Result = True
                                Exit For
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
            Result = False
        End Try
        If Not Result Then SerialPort.Close()
        Return Result
    End Function

    'Avvia il timer per TimeoutMs millisecondi e rimane in attesa della risposta e
    'Prima che il countdown scada, ritorna true se riceve dal modulo remoto OK o ER, 
    'altrimenti ritorna false quando scade il timeout
    Public Function WaitForAnswer(ByVal TimeoutMs As Integer) As Boolean
        ' Any non-empty reply ends the wait, not only OK or ER. Timer1 is turned off before arming
        ' so the new interval starts from now.
        Timer1.Enabled = False
        Timer1.Interval = TimeoutMs
        m_LastAnswer = ""
        Timer1.Enabled = True
        Do
            If m_LastAnswer <> "" Then
                Timer1.Enabled = False
                Return True
            End If
            My.Application.DoEvents()
        Loop While Timer1.Enabled
        Return False
    End Function

    '*******************************************************
    'Invio byte su seriale, attende risposta 
    'max attesa = 250 ms;
    'Ritorna Timeout se non ho ricevuto nulla; 
    '********************************************************
    Private Function Transmit(ByVal Source() As Byte, ByVal Count As Byte, ByVal AcceptAnyAnswer As Boolean) As TransmitResult
        ' The input buffer and m_LastAnswer are cleared before writing, so an older reply cannot
        ' be taken for the answer to this one. The loop ends on OK, on ER, or when Timer1_Tick
        ' turns the timer off.
        If SerialPort.IsOpen Then
            SerialPort.DiscardInBuffer()
            m_LastAnswer = ""
            Timer1.Enabled = False
            SerialPort.Write(Source, 0, Count)
            Timer1.Interval = RX_TIMEOUT_MS
            Timer1.Enabled = True
            Do
                If m_LastAnswer = "OK" Then
                    Timer1.Enabled = False
                    Return TransmitResult.Ok
                ElseIf m_LastAnswer = "ER" Then
                    ' The ER returns leave Timer1 running; the next send or wait turns it off
                    ' before re-arming it, and Timer1_Tick only turns it off.
                    If AcceptAnyAnswer Then
                        Return TransmitResult.Ok
                    Else
                        Return TransmitResult.Er
                    End If
                End If
                ' Pumping events lets Timer1_Tick run on this thread; any two-character reply
                ' other than OK or ER keeps the loop waiting until the timeout.
                My.Application.DoEvents()
            Loop While Timer1.Enabled
        End If
        ' A closed port, such as one that could not be reopened at a new rate, sends nothing.
        Return TransmitResult.Timeout
    End Function

    '******************************************************************************
    'Converte una stringa in un array di byte da inviare e passa all'altra funzione
    'Ripete l'operazione fino a 3 volte se non riceve le risposte "OK"
    '******************************************************************************
    Private Function Transmit(ByVal Source As String, ByVal AcceptAnyAnswer As Boolean) As TransmitResult
        'Copia i caratteri della stringa di input nel buffer gBufferTx
        ' Source must fit in gBufferTx, which holds 257 bytes. Each character is sent as its Asc
        ' code.
        For i As Short = 0 To Source.Length - 1
            ' The Count parameter of the byte form is a Byte, so the length passed to it must be
            ' between 0 and 255.
            gBufferTx(i) = Asc(Source(i))
        Next

        'Ritenta fino a 3 invii se non accetta l'ack/nack ricevuto
        For i As Byte = 1 To 3
            ' Up to three sends while a reply keeps arriving without being accepted. For example,
            ' ER, ER, OK returns Ok on the third send, while three ER replies end in Timeout, not
            ' Er.
            If Transmit(gBufferTx, Source.Length, AcceptAnyAnswer) = TransmitResult.Ok Then
                Return TransmitResult.Ok
            End If
            'Esce immediatamente se non riceve nulla, senza ritentare
            If m_LastAnswer = String.Empty Then
                Return TransmitResult.Timeout
            End If
        Next
        Return TransmitResult.Timeout
    End Function

    '*******************************************************
    'Riceve risposta da modulo espansione su una seriale
    'Memorizza i primi due caratteri ricevuti come ultima risposta
    '********************************************************
    Private Sub SerialPort_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles SerialPort.DataReceived
        ' SerialPort raises this event on a worker thread. It reads all available bytes, appends a
        ' line feed after each carriage return and keeps only the first two characters.
        If m_DisableRxEvent Then Return
        Dim RcvDatas As String
        Dim RcvChar As Byte
        RcvDatas = ""

        While SerialPort.BytesToRead <> 0

            RcvChar = SerialPort.ReadChar 'il carattere successivo presente nel buffer di ricezione
            RcvDatas = RcvDatas & Chr(RcvChar)
            If RcvChar = 13 Then RcvDatas = RcvDatas & vbLf
        End While
        ' A chunk of fewer than two characters leaves m_LastAnswer unchanged; for example "OK"
        ' followed by a carriage return gives "OK".
        If RcvDatas.Length >= 2 Then
            m_LastAnswer = RcvDatas.Substring(0, 2)
        End If
    End Sub

    'Invia una stringa sulla seriale, attende la risposta e la ritorna in output
    Public Function TransmitAndReceive(ByVal TxText As String) As String
        ' With the event handler off, it writes the text, waits a fixed 2000 ms while pumping
        ' events, then takes whatever the port buffered. There is no check for OK or ER, and the
        ' caller parses the raw text.
        Dim StartTickCount As Integer
        m_DisableRxEvent = True
        SerialPort.DiscardInBuffer()
        SerialPort.Write(TxText)

        '******************
        StartTickCount = My.Computer.Clock.TickCount
        While My.Computer.Clock.TickCount - StartTickCount < 2000
            My.Application.DoEvents()
        End While
        '******************

        Dim tmp As String = SerialPort.ReadExisting
        m_DisableRxEvent = False
        Return tmp
    End Function

    ''' <summary>
    ''' Timer1 acts as a one-shot: turning it off on the first tick is the signal that the Transmit
    ''' and WaitForAnswer loops poll.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        'Scade il timeout
        Timer1.Enabled = False
    End Sub

    '************************************
    'Memorizza la porta seriale selezionata  
    '************************************
    Private Sub cbx_ComPort_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbx_ComPort.SelectedIndexChanged
        ' SearchAndProgramModule opens the port by this stored name, so selecting a port here
        ' decides where programming happens.
        m_Preferences.SerialPortName = cbx_ComPort.Text
    End Sub

    ''' <summary>
    ''' Builds "AT" plus name, "=", value and a carriage return; register "S200" with value 5 gives
    ''' "ATS200=5" and a CR. When S210 is accepted, the module takes the new baud rate, so the port
    ''' is reopened at the text of that value before the next command.
    ''' </summary>
    Private Function ProgramRegister(ByVal theRegister As Register, ByVal theValue As Integer) As Boolean
        If Transmit(GENERAL_AT & theRegister.Name & "=" & theValue.ToString & vbCr, False) = TransmitResult.Ok Then
            If theRegister.Name = "S210" Then
                If Not SerialPortSetBaudRate(theRegister.GetTextOfValue(theValue)) Then Return False
            End If
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Writes the register's working value, CurrentValue.
    ''' </summary>
    Private Function ProgramRegister(ByVal theRegister As Register) As Boolean
        Return ProgramRegister(theRegister, theRegister.CurrentValue)
    End Function

    ''' <summary>
    ''' Waits without blocking the window by pumping events until the tick count has advanced by the
    ''' given milliseconds.
    ''' </summary>
    Private Sub Delay(ByVal Milliseconds As Integer)
        Dim StartTickCount As Integer
        StartTickCount = My.Computer.Clock.TickCount
        While My.Computer.Clock.TickCount - StartTickCount < Milliseconds
            My.Application.DoEvents()
        End While
    End Sub

    ''' <summary>
    ''' Expects the port open in command mode, as IsOneRfModulePresent leaves it. Every path ends
    ''' with the port closed. The result is True only when every register was accepted and ATO got
    ''' an OK.
    ''' </summary>
    Private Function ProgramModule() As Boolean
        SerialPort.DiscardInBuffer()

        If ckb_AdvancedMode.Checked Then
            ' ATR restores every default, including S210, so the port must follow to the default
            ' rate before more commands are understood; the 500 ms pause follows the reset.
            If Transmit(AT_ALL_DEFAULT & vbCr, False) = TransmitResult.Ok Then
                'Il reset riporta l'S210 al valore di default: aggiorna il baudrate della seriale
                Dim reg = m_Config.GetRegisterByName("S210")
                If Not SerialPortSetBaudRate(reg.GetTextOfValue(reg.DefaultValue)) Then Return False
                Delay(500)
            Else
                SerialPort.Close()
                Return False
            End If
        Else
            ' Base mode first writes the SafeValue of every register whose SaveValueIsValid holds,
            ' except S210, so the baud rate found during the search stays in force.
            For Each reg In m_Config.Registers
                If Not SerialPort.IsOpen Then
                    SerialPort.Open()
                End If
                If (reg.Name <> "S210") And reg.SaveValueIsValid Then
                    If Not ProgramRegister(reg, reg.SafeValue) Then
                        ShowMessage("_RegProgFail", reg.Name & " (" & GetTranslatedText(reg.Text) & ")", True)
                        SerialPort.Close()
                        Return False
                    Else
                        Delay(100)
                    End If
                End If
            Next
        End If

        ' Second pass writes each register's CurrentValue. In advanced mode S210 is included, and
        ' ProgramRegister switches the port to the new rate as soon as it is accepted.
        For Each reg In m_Config.Registers
            If Not SerialPort.IsOpen Then
                SerialPort.Open()
            End If
            If Not ckb_AdvancedMode.Checked And reg.Name = "S210" Then Continue For
            If Not ProgramRegister(reg) Then
                ShowMessage("_RegProgFail", reg.Name & " (" & GetTranslatedText(reg.Text) & ")", True)
                SerialPort.Close()
                Return False
            Else
                Delay(100)
            End If
        Next

        Dim res As Boolean
        ' ATO ends command mode; its result alone decides the return value once all registers are
        ' written.
        If Transmit(AT_OPERATING_MODE & vbCr, False) = TransmitResult.Ok Then
            res = True
        Else
            res = False
        End If

        SerialPort.Close()

        Return res
    End Function

    Private Function SearchModule(ByVal SerialPortName As String) As Boolean
        If SerialPort.IsOpen Then SerialPort.Close()
        ' PortName can only change while the port is closed, hence the close above.
        SerialPort.PortName = SerialPortName

        Return IsOneRfModulePresent()
    End Function

    Private Function SearchModule() As Boolean
        Return SearchModule(cbx_ComPort.Text)
    End Function

    '******************************************
    'Programmazione del modulo  
    '******************************************
    Private Sub SearchAndProgramModule()
        ' Ignored while busy. It checks that the saved port opens, closes it again, searches for
        ' the module and programs it. The LED goes off at the start, orange once the module is
        ' found, then green or red. BusyEnd runs on each way out.
        If BusyBegin() Then Return

        SetLedOff()
        ShowMessage("")

        If SerialPort.IsOpen Then SerialPort.Close()
        SerialPort.PortName = m_Preferences.SerialPortName

        If Not TryOpenSerialPort() Then
            MsgBox(GetTranslatedText("_ErrComOpen") & SerialPort.PortName, MsgBoxStyle.Exclamation)
            BusyEnd()
            Exit Sub
        Else
            SerialPort.Close()
        End If

        ' ProgramModule shows its own message when a register fails; a failed ATO only turns the
        ' LED red.
        If SearchModule() Then
            If ProgramModule() Then
                SetLedGreen()
                ShowMessage("_ModuleProgramOk")
            Else
                SetLedRed()
            End If
        Else
            SetLedRed()
            ShowMessage("_ModuleNotFound", "", True)
        End If

        BusyEnd()
    End Sub

#Region "Pulsante di Programmazione Module"

    '******************************************
    'pulsante programmazione del modulo  
    '******************************************
    Private Sub but_ProgramModule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles but_ProgramModule.Click
        SearchAndProgramModule()
    End Sub

#End Region

#Region "Pulsante Wizard di Configurazione"

    ''' <summary>
    ''' Ignored while busy, like the other handlers that start an operation.
    ''' </summary>
    Private Sub but_Wizard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles but_Wizard.Click
        If m_Busy Then Return
        StartWizard()
    End Sub

    Private Sub StartWizard()
        ' Base mode needs a valid report and first copies it into the registers, because its
        ' wizard steps start from the registers' current values.
        If Not ckb_AdvancedMode.Checked Then
            If Not m_IsReportValid Then Exit Sub
            FillRegistersFromConfigReport()
        End If

        ShowWizardPage()
        OnStepFirst(True)
    End Sub

#End Region

#Region "Gestione Wizard"

    ''' <summary>
    ''' A route can pin registers to fixed values; they are applied once, when the route is chosen
    ''' on the first page.
    ''' </summary>
    Private Sub SetForcedValues()
        If m_Config.WizardRoutes(m_WizardRouteIndex).ForcedValues IsNot Nothing Then
            For Each forced In m_Config.WizardRoutes(m_WizardRouteIndex).ForcedValues
                m_Config.GetRegisterByName(forced.Register).CurrentValue = forced.Value
            Next
        End If
    End Sub

    ''' <summary>
    ''' The route selection page is the wizard's first page.
    ''' </summary>
    Private Function IsFirstStep() As Boolean
        Return m_CurrentStepIndex = -1
    End Function

    ''' <summary>
    ''' Rebuilds whatever page the wizard is on, either after Back or after a language change.
    ''' </summary>
    Private Sub OnStep(ByVal Forward As Boolean)

        If m_CurrentStepIndex = -1 Then
            OnStepFirst(Forward)
        Else
            OnStepChanged()
        End If
    End Sub

    ''' <summary>
    ''' Shows the route selection page. In advanced mode every route but the last is listed, and all
    ''' registers are reset. Base mode lists every route, selects the last one and clicks Next or
    ''' Back itself, so the user never sees this page. For example, routes 0 to 3 list as 0 to 2 in
    ''' advanced mode, while base mode locks onto 3.
    ''' </summary>
    Private Sub OnStepFirst(ByVal Forward As Boolean)
        'Configura la combo con l'elenco dei Wizard Route
        m_CurrentStepIndex = -1
        lbl_Step.Text = GetTranslatedText("_Instrument")
        lbl_Units.Text = ""
        cbx_Step.Items.Clear()
        m_ComboValueList.Clear()

        Dim LastUsefulWizardRoute As Short = m_Config.WizardRoutes.GetUpperBound(0)
        If ckb_AdvancedMode.Checked Then LastUsefulWizardRoute -= 1


        For i As Short = 0 To LastUsefulWizardRoute
            cbx_Step.Items.Add(GetTranslatedText(m_Config.WizardRoutes(i).Text))
        Next

        txb_Comment.Text = ""

        If ckb_AdvancedMode.Checked Then
            ' A route index left from base mode, which can be the last route, is out of range here
            ' and falls back to 0.
            If m_WizardRouteIndex > cbx_Step.Items.Count - 1 Then m_WizardRouteIndex = 0
            cbx_Step.SelectedIndex = m_WizardRouteIndex
            cbx_Step.Enabled = True

            'Resetta tutti i valori dei registri
            For Each reg In m_Config.Registers
                ' Integer.MinValue marks every register as not set by this run of the wizard.
                reg.CurrentValue = Integer.MinValue
            Next
        Else
            cbx_Step.SelectedIndex = m_Config.WizardRoutes.GetUpperBound(0)
            cbx_Step.Enabled = False
        End If
        ' Back is offered only when there is a valid report page to return to.
        but_Back.Enabled = m_IsReportValid

        ' Forward comes from StartWizard or a language change; backward comes from Back on step 0.
        ' In base mode this turns into a second Back click, which leaves for the report page.
        If Not ckb_AdvancedMode.Checked Then
            If Forward Then
                but_Next.PerformClick()
            Else
                but_Back.PerformClick()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the selected value into the step's register and remembers the combo index. With no
    ''' selection the register keeps its value.
    ''' </summary>
    Private Sub OnBeforeNextStep()
        Dim myReg As Register = m_Config.GetRegisterByName(m_Config.WizardRoutes(m_WizardRouteIndex).WizardSteps(m_CurrentStepIndex).Register)
        If cbx_Step.SelectedIndex <> -1 Then
            myReg.CurrentValue = m_ComboValueList(cbx_Step.SelectedIndex)
        End If
        'Ricorda l'indice della combo e aggiorna la configurazione corrente
        m_Config.WizardRoutes(m_WizardRouteIndex).WizardSteps(m_CurrentStepIndex).ComboIndex = cbx_Step.SelectedIndex
        m_Config.WizardRoutes(m_WizardRouteIndex).WizardSteps(m_CurrentStepIndex).Traversed = True
    End Sub

    ''' <summary>
    ''' Fills the combo with the register's unlocked values and chooses a selection. The first visit
    ''' in advanced mode takes the value nearest the register default. Later visits in advanced mode
    ''' take the step's stored Value, and base mode takes the register's CurrentValue. A value no
    ''' longer listed falls back to the nearest default.
    ''' </summary>
    Private Sub OnStepChanged()
        but_Next.Focus()

        'Configura la combo con gli elementi del registro selezionato
        Dim myReg As Register = m_Config.GetRegisterByName(m_Config.WizardRoutes(m_WizardRouteIndex).WizardSteps(m_CurrentStepIndex).Register)

        lbl_Step.Text = GetTranslatedText(myReg.Text)
        lbl_Units.Text = myReg.Units
        cbx_Step.Items.Clear()
        m_ComboValueList.Clear()
        m_ComboCommentList.Clear()
        Dim counter As Integer = 0

        ' -1 stands for no selection when every value is locked.
        Dim DefaultIndex As Integer = -1
        Dim bShowDefaultItem As Boolean
        ' In base mode the default is never preferred, because the values come from the loaded
        ' report.
        If ckb_AdvancedMode.Checked Then
            bShowDefaultItem = Not m_Config.WizardRoutes(m_WizardRouteIndex).WizardSteps(m_CurrentStepIndex).Traversed
        Else
            bShowDefaultItem = False
        End If

        Dim MinimumDistance = 9999999
        For Each possible In myReg.PossibleValues
            If Not myReg.IsValueLocked(possible.Value) Then
                cbx_Step.Items.Add(GetTranslatedText(possible.Text))
                m_ComboValueList.Add(possible.Value)
                m_ComboCommentList.Add(GetTranslatedText(possible.Comment))
                ' Ties keep the first item. For example, default 5 with values 2, 4, 6 and 9 gives
                ' distances 3, 1, 1 and 4, so item 1, the value 4, becomes the default.
                Dim distance As Integer = Math.Abs(myReg.DefaultValue - possible.Value)
                If distance < MinimumDistance Then
                    MinimumDistance = distance
                    DefaultIndex = counter
                End If
                counter += 1
            End If
        Next

        If bShowDefaultItem Then
            ' Setting SelectedIndex raises cbx_Step_SelectedIndexChanged, which stores the value
            ' in the step and marks it Traversed, so the step counts as visited once it is shown.
            cbx_Step.SelectedIndex = DefaultIndex
        Else
            Dim SearchedValue As Integer
            If ckb_AdvancedMode.Checked Then
                SearchedValue = m_Config.WizardRoutes(m_WizardRouteIndex).WizardSteps(m_CurrentStepIndex).Value
            Else
                SearchedValue = myReg.CurrentValue
            End If
            If m_ComboValueList.Contains(SearchedValue) Then
                cbx_Step.SelectedIndex = m_ComboValueList.IndexOf(SearchedValue)
            Else
                cbx_Step.SelectedIndex = DefaultIndex
            End If
        End If

        ' A single possible value needs no choice, so the combo locks with it selected.
        cbx_Step.Enabled = cbx_Step.Items.Count <> 1

        ' With every value locked nothing can be selected, and Next stays off until a selection
        ' arrives.
        If cbx_Step.SelectedIndex = -1 Then but_Next.Enabled = False
    End Sub

    Private Sub but_Next_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles but_Next.Click
        ' Any forward move leaves a page that Back can return to.
        but_Back.Enabled = True

        If IsFirstStep() Then
            'Memorizza l'indice della ComboStep in m_WizardRouteIndex e configura la combo dei passi
            m_WizardRouteIndex = cbx_Step.SelectedIndex
            ' The combo index is also the route index, because the route page lists routes from
            ' index 0 in order.
            SetForcedValues()
            m_CurrentStepIndex = 0

            OnStepChanged()

        Else

            'Scrive il valore selezionale nel registro con indice cbx_Step.SelectedIndex
            If m_CurrentStepIndex < m_Config.WizardRoutes(m_WizardRouteIndex).WizardSteps.GetUpperBound(0) Then
                ' Commits the current step before moving on; the last step is committed by End
                ' instead.
                OnBeforeNextStep()

                'Configura lo step successivo nella combo
                m_CurrentStepIndex += 1
                OnStepChanged()
            End If
        End If

        ' On the last step End replaces Next, and End commits that step. A route of one step
        ' reaches it from the route page.
        If m_CurrentStepIndex = m_Config.WizardRoutes(m_WizardRouteIndex).WizardSteps.GetUpperBound(0) Then
            but_Next.Visible = False
            but_End.Visible = True
            but_End.Focus()
        End If
    End Sub

    ''' <summary>
    ''' On the route page, Back undoes the wizard by reloading the registers from the valid report
    ''' and returns to the report page. On a step, that step's register goes back to its default,
    ''' Next replaces End, and the previous page is rebuilt.
    ''' </summary>
    Private Sub but_Back_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles but_Back.Click
        If m_CurrentStepIndex = -1 Then
            'Ci troviamo nella pagina del wizard e si vuole tornare alla pagina del report
            MessageRestore()
            If m_IsReportValid Then
                FillRegistersFromConfigReport()
            End If
            ShowReportPage()

        ElseIf m_CurrentStepIndex >= 0 Then
            'Il valore nel registro corrente viene resettato al valore di default
            Dim myReg As Register = m_Config.GetRegisterByName(m_Config.WizardRoutes(m_WizardRouteIndex).WizardSteps(m_CurrentStepIndex).Register)
            myReg.CurrentValue = myReg.DefaultValue
            but_End.Visible = False
            but_Next.Visible = True
            but_Next.ForeColor = Color.Black

            m_CurrentStepIndex -= 1
            ' From step 0 this reaches OnStepFirst(False), which in base mode clicks Back again
            ' and so lands on the report page.
            OnStep(False)
        End If
    End Sub

    ''' <summary>
    ''' Commits the last step, copies every register into the report, marks it as the wizard's
    ''' result and shows it.
    ''' </summary>
    Private Sub but_End_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles but_End.Click
        OnBeforeNextStep()
        lbl_XmlFileName.Text = GetTranslatedText("_WizardCnf")
        UpdateConfigReport(True)
        ShowReportPage()
    End Sub

#End Region

#Region "Lista passi"

    Private Sub cbx_Step_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbx_Step.SelectedIndexChanged
        ' Any selection allows Next, including the one set while building the step.
        but_Next.Enabled = True
        txb_Comment.Text = ""
        If m_ComboCommentList IsNot Nothing Then
            ' On the route page the combo index picks the route's comment directly.
            If IsFirstStep() Then
                txb_Comment.Text = GetTranslatedText(m_Config.WizardRoutes(cbx_Step.SelectedIndex).Comment)
            Else
                ' Stores the chosen value on the step itself, so a later visit in advanced mode
                ' restores it.
                m_Config.WizardRoutes(m_WizardRouteIndex).WizardSteps(m_CurrentStepIndex).Value = m_ComboValueList(cbx_Step.SelectedIndex)
                m_Config.WizardRoutes(m_WizardRouteIndex).WizardSteps(m_CurrentStepIndex).Traversed = True
                If 0 <= cbx_Step.SelectedIndex And cbx_Step.SelectedIndex < m_ComboCommentList.Count Then
                    txb_Comment.Text = GetTranslatedText(m_ComboCommentList(cbx_Step.SelectedIndex))
                End If
            End If
        End If
    End Sub

#End Region

    Private Function LoadConfigReportFromXmlFile(ByVal XmlFileName As String) As Boolean
        Dim serializer As New Xml.Serialization.XmlSerializer(m_ConfigReport.GetType)
        ' Kept so that a failed load can fall back to the report that was in use before.
        Dim PreviousReport As ConfigReport = m_ConfigReport
        Try
            Using reader As New System.IO.StreamReader(XmlFileName)
                m_ConfigReport = serializer.Deserialize(reader)
            End Using
            ' Writes the new values into the registers by name; an unknown name throws, which
            ' sends control to the catch below.
            FillRegistersFromConfigReport()
            txb_ConfigDescription.Text = m_ConfigReport.Description
            ' A successful load makes the report valid; the caller refreshes the list and the
            ' controls.
            m_IsReportValid = True
            lbl_XmlFileName.Text = GetShortFileName(XmlFileName)
            Return True
        Catch ex As Exception
            ' A report that names a register unknown to the configuration gives way to the
            ' previous one, and the registers that it changed are filled from that again.
            If m_ConfigReport IsNot PreviousReport Then
                m_ConfigReport = PreviousReport
                If m_IsReportValid Then FillRegistersFromConfigReport()
            End If
            Return False
        End Try
    End Function

    Private Sub SaveConfigReport(ByVal XmlFileName As String)
        ' The description box is copied in first, so edits made on the report page are saved with
        ' the values.
        m_ConfigReport.Description = txb_ConfigDescription.Text

        Try
            Dim writer As System.IO.StreamWriter
            Dim serializer As New Xml.Serialization.XmlSerializer(m_ConfigReport.GetType)
            writer = New System.IO.StreamWriter(XmlFileName)
            serializer.Serialize(writer, m_ConfigReport)
            writer.Close()
            lbl_XmlFileName.Text = GetShortFileName(XmlFileName)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub FillConfigReportFromRegisters()
        ' Rebuilds the report from scratch with one parameter per register, in configuration
        ' order, and marks it valid.
        m_ConfigReport.ClearParameters()
        Dim param As ConfigReport.Parameter
        For Each reg In m_Config.Registers
            param.Name = reg.Name
            param.Value = reg.CurrentValue
            m_ConfigReport.AddParameter(param)
        Next
        m_IsReportValid = True
    End Sub

    Private Sub FillRegistersFromConfigReport()
        For Each param In m_ConfigReport.Parameters
            ' A name missing from the configuration leaves reg as Nothing, and the assignment
            ' below throws.
            Dim reg As Register = m_Config.GetRegisterByName(param.Name)
            reg.CurrentValue = param.Value
        Next
    End Sub

    ''' <summary>
    ''' Write errors are ignored, so a failed save leaves the previous preferences file as it was.
    ''' </summary>
    Private Sub SavePreferences()

        Dim serializer As New Xml.Serialization.XmlSerializer(m_Preferences.GetType)
        Try
            Dim writer As System.IO.StreamWriter
            writer = New System.IO.StreamWriter(FullPath(PREFERENCES_FILENAME))
            serializer.Serialize(writer, m_Preferences)
            writer.Close()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub DisplayConfigReport()
        Dim counter As Integer
        Dim theItem As ListViewItem

        ' Columns are rebuilt on each call, so their headers follow the current language.
        lsv_ConfigReport.Clear()
        lsv_ConfigReport.AutoResizeColumns(ColumnHeaderAutoResizeStyle.None)
        lsv_ConfigReport.Columns.Add(GetTranslatedText("_Parameter"), 150, HorizontalAlignment.Left)
        lsv_ConfigReport.Columns.Add(GetTranslatedText("_Value"), 120, HorizontalAlignment.Left)
        lsv_ConfigReport.Columns.Add(GetTranslatedText("_Units"), 80, HorizontalAlignment.Left)

        Dim items = New List(Of ListViewItem)
        ' With no report loaded yet there are no parameters, and only the headers are relabelled.
        For Each param In If(m_ConfigReport.Parameters, New ConfigReport.Parameter() {})
            Dim reg As Register = m_Config.GetRegisterByName(param.Name)
            theItem = New ListViewItem(GetTranslatedText(reg.Text))
            theItem.SubItems.Add(GetTranslatedText(reg.GetTextOfValue(param.Value)))
            theItem.SubItems.Add(reg.Units)
            items.Add(theItem)
        Next
        lsv_ConfigReport.Items.AddRange(items.ToArray)

        For counter = 0 To 2
            ' A width of -1 makes the ListView fit the column to its widest item; eight pixels of
            ' padding are then added.
            lsv_ConfigReport.Columns(counter).Width = -1
            lsv_ConfigReport.Columns(counter).Width += 8
        Next
    End Sub

    Private Sub UpdateConfigReport(ByVal FillFromRegisters As Boolean)
        ' Changing the report means it no longer mirrors the module, so the received flag drops;
        ' RetrieveModuleConfiguration sets it again after calling this.
        m_ConfigReceived = False
        If FillFromRegisters Then FillConfigReportFromRegisters()
        FillComboRadioChannel()
        DisplayConfigReport()
    End Sub

#Region "Combo Canale radio"

    Private Sub cbx_RadioChannel_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbx_RadioChannel.SelectedIndexChanged
        If cbx_RadioChannel.Visible Then
            ' Skips the single event raised by FillComboRadioChannel selecting the current channel
            ' itself.
            If m_IgnoreComboRadioChannelSelectedIndexChanged Then
                m_IgnoreComboRadioChannelSelectedIndexChanged = False
                Exit Sub
            End If
            Dim myReg As Register = m_Config.GetRegisterByName("S200")
            ' m_ComboValueList holds the channel values here, because FillComboRadioChannel
            ' refilled it; the new S200 value then flows into the report.
            myReg.CurrentValue = m_ComboValueList(cbx_RadioChannel.SelectedIndex)
            UpdateConfigReport(True)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Ignored while busy. An empty description needs confirmation, and the dialog starts in the
    ''' application folder.
    ''' </summary>
    Private Sub but_SaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles but_SaveAs.Click
        If m_Busy Then Return

        If txb_ConfigDescription.Text = "" Then
            If MsgBox(GetTranslatedText("_ConfirmEmptyDescr"), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Exit Sub
            End If
        End If

        SaveFileDialog1.InitialDirectory = My.Application.Info.DirectoryPath
        SaveFileDialog1.AddExtension = True
        SaveFileDialog1.DefaultExt = "xml"
        SaveFileDialog1.Filter = "File xml (*.xml)|*.xml"
        SaveFileDialog1.FileName = "*.xml"

        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            SaveConfigReport(SaveFileDialog1.FileName)
        End If

    End Sub

    ''' <summary>
    ''' Cancelling keeps the dialog open, so the user must choose another name.
    ''' </summary>
    Private Sub SaveFileDialog1_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        Dim ShortFileName As String = GetShortFileName(SaveFileDialog1.FileName)
        ' The program's own files cannot be chosen as a save target. The comparison ignores case,
        ' as Windows file names do.
        If String.Equals(ShortFileName, GLOBALCONFIG_FILENAME, StringComparison.OrdinalIgnoreCase) _
            Or String.Equals(ShortFileName, LANGUAGES_FILENAME, StringComparison.OrdinalIgnoreCase) _
            Or String.Equals(ShortFileName, PREFERENCES_FILENAME, StringComparison.OrdinalIgnoreCase) _
            Or String.Equals(ShortFileName, LASTCONFIG_FILENAME, StringComparison.OrdinalIgnoreCase) _
        Then
            SaveFileDialog1.FileName = "*.xml"
            MsgBox(GetTranslatedText("_ChooseDifferentFileName"))
            e.Cancel = True
        End If
    End Sub

    Private Sub but_LoadXml_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles but_LoadXml.Click
        If m_Busy Then Return

        ' Leaving the wizard after a step has been passed asks first; the route page can be left
        ' without asking.
        If IsShownWizardPage() Then
            If m_CurrentStepIndex <> -1 Then
                If MsgBox(GetTranslatedText("_StopWizard"), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then Return
            End If
        End If

        OpenFileDialog1.InitialDirectory = My.Application.Info.DirectoryPath
        OpenFileDialog1.FileName = "*.xml"
        OpenFileDialog1.DefaultExt = "xml"
        OpenFileDialog1.Filter = "File xml (*.xml)|*.xml"

        ' A failed load keeps the previous report, as LoadConfigReportFromXmlFile restores it.
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If LoadConfigReportFromXmlFile(OpenFileDialog1.FileName) Then
                'Carica le informazioni presenti nel file xml consone con il file xml della prima pagina
                ShowReportPage()
                UpdateConfigReport(False)
                ' The first valid report enables the list, Program and Wizard.
                UpdateControlsEnable()
            Else
                MsgBox(GetTranslatedText("_ErrLoad"), MsgBoxStyle.Exclamation)
            End If
        End If
    End Sub

#Region "Messaggi"

    ''' <summary>
    ''' The wizard page hides the status message; MessageRestore puts it back when Back leaves the
    ''' route page.
    ''' </summary>
    Private Sub MessageSaveAndClear()
        m_MessageSaved = txb_Message.Text
        m_MessageSavedTextColor = txb_Message.ForeColor

        txb_Message.Clear()
    End Sub

    Private Sub MessageRestore()
        txb_Message.Text = m_MessageSaved
        txb_Message.ForeColor = m_MessageSavedTextColor
    End Sub

#End Region

    ''' <summary>
    ''' Lists the unlocked S200 values and selects the one equal to the register's CurrentValue. The
    ''' enable state set at the end can be overridden by ConfigReportEnable and
    ''' UpdateControlsEnable.
    ''' </summary>
    Private Sub FillComboRadioChannel()
        cbx_RadioChannel.Items.Clear()
        ' Clearing the shared value list is why this runs only while the report page is shown.
        m_ComboValueList.Clear()

        Dim myReg As Register = m_Config.GetRegisterByName("S200")

        Dim counter As Integer = 0
        For Each possible In myReg.PossibleValues
            If Not myReg.IsValueLocked(possible.Value) Then
                cbx_RadioChannel.Items.Add(GetTranslatedText(possible.Text))
                m_ComboValueList.Add(possible.Value)
                ' counter stops growing at the match, so it equals the item's position. For
                ' example, unlocked values 10, 11 and 12 with CurrentValue 11 select item 1; with
                ' no match nothing is selected.
                If possible.Value = myReg.CurrentValue Then
                    m_IgnoreComboRadioChannelSelectedIndexChanged = True
                    cbx_RadioChannel.SelectedIndex = counter
                Else
                    counter += 1
                End If
            End If
        Next

        ' A single channel leaves nothing to choose.
        cbx_RadioChannel.Enabled = cbx_RadioChannel.Items.Count > 1
    End Sub

#Region "Funzioni di abilitazione visuale pagine report/wizard/messaggi"

    Private Sub ShowReportPage()
        gbx_Wizard.Visible = False
        gbx_ConfigReport.Location = New Point(LOC_GROUPBOX_X, LOC_GROUPBOX_Y)
        gbx_ConfigReport.Visible = True

        but_RetrieveModule.Enabled = True
        but_SaveAs.Enabled = True
        but_LoadXml.Enabled = True

        ' Refilled on each show, because the wizard may have changed S200 and overwritten the
        ' shared value list.
        FillComboRadioChannel()
        but_ProgramModule.Focus()
    End Sub

    Private Sub ShowWizardPage()
        ' The report's status message is stored before the wizard clears it.
        MessageSaveAndClear()
        gbx_ConfigReport.Visible = False
        but_End.Visible = False
        but_Next.Visible = True

        gbx_Wizard.Location = New Point(LOC_GROUPBOX_X, LOC_GROUPBOX_Y)
        gbx_Wizard.Visible = True

        but_RetrieveModule.Enabled = False
        but_SaveAs.Enabled = False
        but_LoadXml.Enabled = False

        but_Next.Focus()
    End Sub

    Private Function IsShownReportPage() As Boolean
        Return gbx_ConfigReport.Visible
    End Function

    Private Function IsShownWizardPage() As Boolean
        Return gbx_Wizard.Visible
    End Function

    'A seconda del valore del primo carattere della stringa, visualizza o una stringa dal dizionario o la stringa stessa
    Private Sub ShowMessage(ByVal Message As String, Optional ByVal AppendText As String = "", Optional ByVal RedHighLight As Boolean = False)
        ' A leading underscore marks a dictionary key, which is kept in Tag and translated; other
        ' text is shown as it is. For example, ("_ModuleFoundAt", "9600") shows the translation
        ' followed by "9600".
        If Message.StartsWith("_") Then
            txb_Message.Tag = Message
            txb_Message.Text = GetTranslatedText(Message)
        Else
            txb_Message.Tag = String.Empty
            txb_Message.Text = Message
        End If

        If AppendText <> String.Empty Then
            txb_Message.Text &= AppendText
        End If

        If RedHighLight Then
            txb_Message.ForeColor = Color.DarkRed
        Else
            txb_Message.ForeColor = SystemColors.ControlText
        End If

    End Sub

#End Region

#Region "Funzioni di gestione LED"

    ''' <summary>
    ''' Refresh repaints at once, because the serial operations hold the UI thread and only pump
    ''' events now and then.
    ''' </summary>
    Private Sub SetLedOff()
        pcb_Led.Image = My.Resources.LedOff
        pcb_Led.Refresh()
    End Sub

    Private Sub SetLedOrange()
        pcb_Led.Image = My.Resources.LedOrange
        pcb_Led.Refresh()
    End Sub

    Private Sub SetLedRed()
        pcb_Led.Image = My.Resources.LedRed
        pcb_Led.Refresh()
    End Sub

    Private Sub SetLedGreen()
        pcb_Led.Image = My.Resources.LedGreen
        pcb_Led.Refresh()
    End Sub

#End Region

    ''' <summary>
    ''' Focus goes straight back to the step combo, so the comment box cannot be edited.
    ''' </summary>
    Private Sub txb_Comment_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txb_Comment.GotFocus
        'Necessario per togliere il focus dalla textBox
        cbx_Step.Focus()
    End Sub

#Region "Mostra Sito Internet"

    Private Sub pcb_CompanyLogo_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pcb_CompanyLogo.MouseEnter
        ' Static keeps one ToolTip for every mouse entry instead of creating a new one each time.
        Static tooltip As New ToolTip
        tooltip.SetToolTip(pcb_CompanyLogo, m_Config.Setup.WebURL)
    End Sub

    Private Sub pcb_CompanyLogo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pcb_CompanyLogo.Click
        'Necessario per l'utilizzo di InternetExplorer in late binding rende l'applicazione 
        'compatibile con computer che non supportano IE
        Dim myIE As Object = CreateObject("InternetExplorer.Application")
        ' The page opened is the setup's address followed by a translated suffix, so each language
        ' can open its own page.
        myIE.MenuBar = False
        myIE.Visible = True
        myIE.Navigate(m_Config.Setup.WebURL & GetTranslatedText("_UrlSuffix"))
    End Sub

#End Region

    Private Function GetShortFileName(ByVal FileName As String) As String
        ' This returns the text after the last backslash or slash, or the whole string when there
        ' is neither. For example, "C:\Cfg\a.xml" and "/cfg/a.xml" give "a.xml".
        Return FileName.Substring(FileName.LastIndexOfAny({"\"c, "/"c}) + 1)
    End Function

    ''' <summary>
    ''' Acts only on a real change of state. Disabling greys the list text; enabling sets the system
    ''' text colour. The channel combo follows the flag here, whatever its item count.
    ''' </summary>
    Private Sub ConfigReportEnable(ByVal Enable As Boolean)
        Static SavedForeColor As Color
        If Enable <> lsv_ConfigReport.Enabled Then
            If Enable Then
                lsv_ConfigReport.ForeColor = SystemColors.ControlText
            Else
                SavedForeColor = lsv_ConfigReport.ForeColor
                lsv_ConfigReport.ForeColor = Color.LightGray
            End If

            lbl_XmlFileName.Enabled = Enable
            lbl_Description.Enabled = Enable
            txb_ConfigDescription.Enabled = Enable
            lsv_ConfigReport.Enabled = Enable
            lbl_RadioChannel.Enabled = Enable
            cbx_RadioChannel.Enabled = Enable
        End If
    End Sub

    'Ritorna false se si è verificato un errore
    Public Function RetrieveModuleConfiguration() As Boolean
        ' Returns True only when the register dump was received and applied; the firmware version
        ' is asked for even after a timeout.
        SetLedOff()
        ShowMessage("")

        Dim ConfigReportEnabled As Boolean = False

        ' In advanced mode the earlier enable state of the report is restored afterwards; in base
        ' mode the report stays disabled unless this read succeeds.
        If ckb_AdvancedMode.Checked Then
            ConfigReportEnabled = lsv_ConfigReport.Enabled
        End If

        ConfigReportEnable(False)

        Dim ReturnValue As Boolean = False
        If SearchModule() Then
            ShowMessage(txb_Message.Text, ". " & GetTranslatedText("_ModuleRetrieving"))

            'Carica AT/S
            Dim StringConfig As String = TransmitAndReceive(AT_REGISTER_STATUS & vbCr)
            If StringConfig Is String.Empty Then
                SetLedRed()
                ShowMessage("_SerialTimeout", "", True)
            Else

                ' The reply is split on carriage returns into "name=value" lines; for example
                ' "S200=5" sets S200 to 5. Names not in the configuration are skipped.
                For Each RegisterLine In StringConfig.Split(vbCr)
                    Dim couple As String() = RegisterLine.Split("=")
                    Dim reg = m_Config.GetRegisterByName(couple(0))
                    If reg IsNot Nothing Then
                        reg.CurrentValue = couple(1)
                    End If
                Next
                ConfigReportEnable(True)
                UpdateConfigReport(True)
                ' Set after UpdateConfigReport, which clears it, so the report counts as read from
                ' the module.
                m_ConfigReceived = True
                ConfigReportEnabled = True
                ReturnValue = True
            End If

            lbl_XmlFileName.Text = GetTranslatedText("_CurrentCnf")
            txb_ConfigDescription.Text = String.Empty

            ShowMessage("_FwVersionRetrieving")
            StringConfig = TransmitAndReceive(AT_FIRMWARE_VERSION & vbCr)
            ' Carriage returns become CR LF so a reply of several lines shows as lines in the
            ' message box, and the trailing line breaks are trimmed.
            StringConfig = StringConfig.Replace(vbCr, vbCrLf)
            StringConfig = StringConfig.TrimEnd(vbCrLf.ToCharArray)
            ShowMessage(StringConfig)
            SetLedGreen()
        Else
            SetLedRed()
            ShowMessage("_ModuleNotFound", "", True)
        End If

        ' The port is left open after a successful search; SearchModule and SearchAndProgramModule
        ' close it before their next use.
        ConfigReportEnable(ConfigReportEnabled)
        UpdateControlsEnable()

        Return ReturnValue
    End Function

    'Carica le impostazioni attuali del modulo su seriale
    Private Sub but_RetrieveModule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles but_RetrieveModule.Click
        If BusyBegin() Then Return
        RetrieveModuleConfiguration()
        BusyEnd()
    End Sub

    ''' <summary>
    ''' The Tag names the label of the other mode, so the checkbox text follows its state. Switching
    ''' back to advanced mode with a valid report turns the report list on again.
    ''' </summary>
    Private Sub ckb_AdvancedMode_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ckb_AdvancedMode.CheckedChanged
        If ckb_AdvancedMode.Checked Then
            ckb_AdvancedMode.Tag = "_BaseMode"
            ShowMessage("_AdvancedModeMessage", "", True)
            If m_IsReportValid Then
                ConfigReportEnable(True)
            End If
        Else
            ckb_AdvancedMode.Tag = "_AdvancedMode"
            ShowMessage("_BaseModeMessage", "")
        End If
        ckb_AdvancedMode.Text = GetTranslatedText(ckb_AdvancedMode.Tag)
        UpdateTitle()
        UpdateControlsEnable()
    End Sub

    ''' <summary>
    ''' Both conditions are needed, so base mode keeps Save, Program and Wizard off until a module
    ''' read enables the list.
    ''' </summary>
    Private Function IsValidConfigReport() As Boolean
        Return lsv_ConfigReport.Enabled And m_IsReportValid
    End Function

    ''' <summary>
    ''' Advanced mode enables the report when it is valid; base mode enables it only after a read
    ''' from the module. For example, base mode at startup with only the saved report loaded keeps
    ''' every report button off.
    ''' </summary>
    Private Sub UpdateControlsEnable()
        ConfigReportEnable(ckb_AdvancedMode.Checked And m_IsReportValid Or _
                (Not ckb_AdvancedMode.Checked And m_ConfigReceived))
        ' Loading a report from XML is offered only in advanced mode.
        but_LoadXml.Enabled = ckb_AdvancedMode.Checked
        but_SaveAs.Enabled = IsValidConfigReport()
        but_ProgramModule.Enabled = IsValidConfigReport()
        but_Wizard.Enabled = IsValidConfigReport()
        lbl_RadioChannel.Enabled = IsValidConfigReport()
        ' The channel combo follows the Program button, which overrides the item-count rule in
        ' FillComboRadioChannel.
        cbx_RadioChannel.Enabled = but_ProgramModule.Enabled
    End Sub
End Class
