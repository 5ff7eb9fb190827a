<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RfToolForm
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla in uno strumento di modifica del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim ListViewItem3 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"", ""}, -1)
        Dim ListViewItem4 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("")
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RfToolForm))
        Me.but_Back = New System.Windows.Forms.Button
        Me.but_Next = New System.Windows.Forms.Button
        Me.txb_Comment = New System.Windows.Forms.TextBox
        Me.SerialPort = New System.IO.Ports.SerialPort(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.pan_CompanyLogo = New System.Windows.Forms.Panel
        Me.pcb_CompanyLogo = New System.Windows.Forms.PictureBox
        Me.pbx_RadioAntenna = New System.Windows.Forms.PictureBox
        Me.ckb_AdvancedMode = New System.Windows.Forms.CheckBox
        Me.lsv_ConfigReport = New System.Windows.Forms.ListView
        Me.col_Name = New System.Windows.Forms.ColumnHeader
        Me.col_Value = New System.Windows.Forms.ColumnHeader
        Me.gbx_ConfigReport = New System.Windows.Forms.GroupBox
        Me.lbl_XmlFileName = New System.Windows.Forms.Label
        Me.lbl_Description = New System.Windows.Forms.Label
        Me.txb_ConfigDescription = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.cbx_ComPort = New System.Windows.Forms.ComboBox
        Me.but_ProgramModule = New System.Windows.Forms.Button
        Me.but_Wizard = New System.Windows.Forms.Button
        Me.lbl_RadioChannel = New System.Windows.Forms.Label
        Me.cbx_RadioChannel = New System.Windows.Forms.ComboBox
        Me.but_LoadXml = New System.Windows.Forms.Button
        Me.but_SaveAs = New System.Windows.Forms.Button
        Me.but_Exit = New System.Windows.Forms.Button
        Me.gbx_Wizard = New System.Windows.Forms.GroupBox
        Me.lbl_Step = New System.Windows.Forms.Label
        Me.lbl_Units = New System.Windows.Forms.Label
        Me.cbx_Step = New System.Windows.Forms.ComboBox
        Me.but_End = New System.Windows.Forms.Button
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.but_Tongue = New System.Windows.Forms.Button
        Me.pcb_Led = New System.Windows.Forms.PictureBox
        Me.txb_Message = New System.Windows.Forms.TextBox
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.but_RetrieveModule = New System.Windows.Forms.Button
        Me.pan_CompanyLogo.SuspendLayout()
        CType(Me.pcb_CompanyLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbx_RadioAntenna, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbx_ConfigReport.SuspendLayout()
        Me.gbx_Wizard.SuspendLayout()
        CType(Me.pcb_Led, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'but_Back
        '
        Me.but_Back.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.but_Back.Location = New System.Drawing.Point(188, 209)
        Me.but_Back.Name = "but_Back"
        Me.but_Back.Size = New System.Drawing.Size(85, 35)
        Me.but_Back.TabIndex = 1
        Me.but_Back.Tag = "_Back"
        Me.but_Back.Text = "_Back"
        Me.but_Back.UseVisualStyleBackColor = True
        '
        'but_Next
        '
        Me.but_Next.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.but_Next.Location = New System.Drawing.Point(279, 209)
        Me.but_Next.Name = "but_Next"
        Me.but_Next.Size = New System.Drawing.Size(85, 35)
        Me.but_Next.TabIndex = 0
        Me.but_Next.Tag = "_Next"
        Me.but_Next.Text = "_Next"
        Me.but_Next.UseVisualStyleBackColor = True
        '
        'txb_Comment
        '
        Me.txb_Comment.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txb_Comment.Location = New System.Drawing.Point(72, 144)
        Me.txb_Comment.Multiline = True
        Me.txb_Comment.Name = "txb_Comment"
        Me.txb_Comment.ReadOnly = True
        Me.txb_Comment.Size = New System.Drawing.Size(227, 30)
        Me.txb_Comment.TabIndex = 5
        Me.txb_Comment.TabStop = False
        Me.txb_Comment.Text = "Comment text box"
        '
        'SerialPort
        '
        Me.SerialPort.ReceivedBytesThreshold = 2
        Me.SerialPort.WriteBufferSize = 1024
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'pan_CompanyLogo
        '
        Me.pan_CompanyLogo.BackColor = System.Drawing.Color.MidnightBlue
        Me.pan_CompanyLogo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pan_CompanyLogo.Controls.Add(Me.pcb_CompanyLogo)
        Me.pan_CompanyLogo.Controls.Add(Me.pbx_RadioAntenna)
        Me.pan_CompanyLogo.Location = New System.Drawing.Point(0, 0)
        Me.pan_CompanyLogo.Name = "pan_CompanyLogo"
        Me.pan_CompanyLogo.Size = New System.Drawing.Size(397, 56)
        Me.pan_CompanyLogo.TabIndex = 4
        '
        'pcb_CompanyLogo
        '
        Me.pcb_CompanyLogo.BackColor = System.Drawing.Color.Transparent
        Me.pcb_CompanyLogo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pcb_CompanyLogo.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pcb_CompanyLogo.Image = My.Resources.Resources.logo_dallaza_lanvidex
        Me.pcb_CompanyLogo.Location = New System.Drawing.Point(6, 5)
        Me.pcb_CompanyLogo.Name = "pcb_CompanyLogo"
        Me.pcb_CompanyLogo.Size = New System.Drawing.Size(183, 46)
        Me.pcb_CompanyLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pcb_CompanyLogo.TabIndex = 4
        Me.pcb_CompanyLogo.TabStop = False
        '
        'pbx_RadioAntenna
        '
        Me.pbx_RadioAntenna.Image = My.Resources.Resources.AntennaAlfa
        Me.pbx_RadioAntenna.Location = New System.Drawing.Point(321, -2)
        Me.pbx_RadioAntenna.Name = "pbx_RadioAntenna"
        Me.pbx_RadioAntenna.Size = New System.Drawing.Size(77, 58)
        Me.pbx_RadioAntenna.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbx_RadioAntenna.TabIndex = 5
        Me.pbx_RadioAntenna.TabStop = False
        '
        'ckb_AdvancedMode
        '
        Me.ckb_AdvancedMode.Appearance = System.Windows.Forms.Appearance.Button
        Me.ckb_AdvancedMode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckb_AdvancedMode.Location = New System.Drawing.Point(278, 13)
        Me.ckb_AdvancedMode.Name = "ckb_AdvancedMode"
        Me.ckb_AdvancedMode.Size = New System.Drawing.Size(85, 35)
        Me.ckb_AdvancedMode.TabIndex = 7
        Me.ckb_AdvancedMode.Tag = "_AdvancedMode"
        Me.ckb_AdvancedMode.Text = "_AdvancedMode"
        Me.ckb_AdvancedMode.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ckb_AdvancedMode.UseVisualStyleBackColor = True
        '
        'lsv_ConfigReport
        '
        Me.lsv_ConfigReport.BackColor = System.Drawing.SystemColors.Info
        Me.lsv_ConfigReport.CausesValidation = False
        Me.lsv_ConfigReport.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.col_Name, Me.col_Value})
        Me.lsv_ConfigReport.FullRowSelect = True
        Me.lsv_ConfigReport.GridLines = True
        Me.lsv_ConfigReport.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lsv_ConfigReport.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem3, ListViewItem4})
        Me.lsv_ConfigReport.Location = New System.Drawing.Point(9, 78)
        Me.lsv_ConfigReport.MultiSelect = False
        Me.lsv_ConfigReport.Name = "lsv_ConfigReport"
        Me.lsv_ConfigReport.Size = New System.Drawing.Size(354, 124)
        Me.lsv_ConfigReport.TabIndex = 5
        Me.lsv_ConfigReport.TabStop = False
        Me.lsv_ConfigReport.UseCompatibleStateImageBehavior = False
        Me.lsv_ConfigReport.View = System.Windows.Forms.View.Details
        '
        'col_Name
        '
        Me.col_Name.Text = "Parametro"
        Me.col_Name.Width = 182
        '
        'col_Value
        '
        Me.col_Value.Text = "Value"
        Me.col_Value.Width = 103
        '
        'gbx_ConfigReport
        '
        Me.gbx_ConfigReport.Controls.Add(Me.ckb_AdvancedMode)
        Me.gbx_ConfigReport.Controls.Add(Me.lbl_XmlFileName)
        Me.gbx_ConfigReport.Controls.Add(Me.lbl_Description)
        Me.gbx_ConfigReport.Controls.Add(Me.txb_ConfigDescription)
        Me.gbx_ConfigReport.Controls.Add(Me.Label4)
        Me.gbx_ConfigReport.Controls.Add(Me.cbx_ComPort)
        Me.gbx_ConfigReport.Controls.Add(Me.but_ProgramModule)
        Me.gbx_ConfigReport.Controls.Add(Me.but_Wizard)
        Me.gbx_ConfigReport.Controls.Add(Me.lbl_RadioChannel)
        Me.gbx_ConfigReport.Controls.Add(Me.lsv_ConfigReport)
        Me.gbx_ConfigReport.Controls.Add(Me.cbx_RadioChannel)
        Me.gbx_ConfigReport.Location = New System.Drawing.Point(12, 403)
        Me.gbx_ConfigReport.Name = "gbx_ConfigReport"
        Me.gbx_ConfigReport.Size = New System.Drawing.Size(370, 250)
        Me.gbx_ConfigReport.TabIndex = 4
        Me.gbx_ConfigReport.TabStop = False
        Me.gbx_ConfigReport.Tag = "_ConfigReport"
        Me.gbx_ConfigReport.Text = "_ConfigReport"
        '
        'lbl_XmlFileName
        '
        Me.lbl_XmlFileName.AutoSize = True
        Me.lbl_XmlFileName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_XmlFileName.Location = New System.Drawing.Point(6, 20)
        Me.lbl_XmlFileName.Name = "lbl_XmlFileName"
        Me.lbl_XmlFileName.Size = New System.Drawing.Size(0, 13)
        Me.lbl_XmlFileName.TabIndex = 8
        '
        'lbl_Description
        '
        Me.lbl_Description.AutoSize = True
        Me.lbl_Description.Location = New System.Drawing.Point(6, 38)
        Me.lbl_Description.Name = "lbl_Description"
        Me.lbl_Description.Size = New System.Drawing.Size(66, 13)
        Me.lbl_Description.TabIndex = 9
        Me.lbl_Description.Tag = "_Description"
        Me.lbl_Description.Text = "_Description"
        '
        'txb_ConfigDescription
        '
        Me.txb_ConfigDescription.Location = New System.Drawing.Point(9, 54)
        Me.txb_ConfigDescription.Name = "txb_ConfigDescription"
        Me.txb_ConfigDescription.Size = New System.Drawing.Size(354, 20)
        Me.txb_ConfigDescription.TabIndex = 1
        Me.txb_ConfigDescription.Tag = ""
        '
        'Label4
        '
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(7, 206)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Tag = "_ComPort"
        Me.Label4.Text = "_ComPort"
        '
        'cbx_ComPort
        '
        Me.cbx_ComPort.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cbx_ComPort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbx_ComPort.FormattingEnabled = True
        Me.cbx_ComPort.Location = New System.Drawing.Point(9, 222)
        Me.cbx_ComPort.Name = "cbx_ComPort"
        Me.cbx_ComPort.Size = New System.Drawing.Size(64, 21)
        Me.cbx_ComPort.Sorted = True
        Me.cbx_ComPort.TabIndex = 2
        '
        'but_ProgramModule
        '
        Me.but_ProgramModule.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.but_ProgramModule.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.but_ProgramModule.Location = New System.Drawing.Point(279, 209)
        Me.but_ProgramModule.Name = "but_ProgramModule"
        Me.but_ProgramModule.Size = New System.Drawing.Size(85, 35)
        Me.but_ProgramModule.TabIndex = 4
        Me.but_ProgramModule.Tag = "_ProgramModule"
        Me.but_ProgramModule.Text = "_ProgramModule"
        Me.but_ProgramModule.UseVisualStyleBackColor = True
        '
        'but_Wizard
        '
        Me.but_Wizard.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.but_Wizard.Location = New System.Drawing.Point(188, 209)
        Me.but_Wizard.Name = "but_Wizard"
        Me.but_Wizard.Size = New System.Drawing.Size(85, 35)
        Me.but_Wizard.TabIndex = 4
        Me.but_Wizard.Tag = "_Wizard"
        Me.but_Wizard.Text = "_Wizard"
        Me.but_Wizard.UseVisualStyleBackColor = True
        '
        'lbl_RadioChannel
        '
        Me.lbl_RadioChannel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.lbl_RadioChannel.AutoSize = True
        Me.lbl_RadioChannel.Location = New System.Drawing.Point(76, 206)
        Me.lbl_RadioChannel.Name = "lbl_RadioChannel"
        Me.lbl_RadioChannel.Size = New System.Drawing.Size(80, 13)
        Me.lbl_RadioChannel.TabIndex = 7
        Me.lbl_RadioChannel.Tag = "_RadioChannel"
        Me.lbl_RadioChannel.Text = "_RadioChannel"
        '
        'cbx_RadioChannel
        '
        Me.cbx_RadioChannel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cbx_RadioChannel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbx_RadioChannel.FormattingEnabled = True
        Me.cbx_RadioChannel.Location = New System.Drawing.Point(79, 222)
        Me.cbx_RadioChannel.MaxDropDownItems = 10
        Me.cbx_RadioChannel.Name = "cbx_RadioChannel"
        Me.cbx_RadioChannel.Size = New System.Drawing.Size(103, 21)
        Me.cbx_RadioChannel.TabIndex = 3
        '
        'but_LoadXml
        '
        Me.but_LoadXml.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.but_LoadXml.Location = New System.Drawing.Point(281, 62)
        Me.but_LoadXml.Name = "but_LoadXml"
        Me.but_LoadXml.Size = New System.Drawing.Size(85, 35)
        Me.but_LoadXml.TabIndex = 2
        Me.but_LoadXml.Tag = "_LoadXml"
        Me.but_LoadXml.Text = "_LoadXml"
        Me.but_LoadXml.UseVisualStyleBackColor = True
        '
        'but_SaveAs
        '
        Me.but_SaveAs.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.but_SaveAs.Location = New System.Drawing.Point(190, 62)
        Me.but_SaveAs.Name = "but_SaveAs"
        Me.but_SaveAs.Size = New System.Drawing.Size(85, 35)
        Me.but_SaveAs.TabIndex = 1
        Me.but_SaveAs.Tag = "_SaveAs"
        Me.but_SaveAs.Text = "_SaveAs"
        Me.but_SaveAs.UseVisualStyleBackColor = True
        '
        'but_Exit
        '
        Me.but_Exit.Location = New System.Drawing.Point(12, 358)
        Me.but_Exit.Name = "but_Exit"
        Me.but_Exit.Size = New System.Drawing.Size(85, 35)
        Me.but_Exit.TabIndex = 3
        Me.but_Exit.Tag = "_Exit"
        Me.but_Exit.Text = "_Exit"
        Me.but_Exit.UseVisualStyleBackColor = True
        '
        'gbx_Wizard
        '
        Me.gbx_Wizard.Controls.Add(Me.txb_Comment)
        Me.gbx_Wizard.Controls.Add(Me.lbl_Step)
        Me.gbx_Wizard.Controls.Add(Me.lbl_Units)
        Me.gbx_Wizard.Controls.Add(Me.cbx_Step)
        Me.gbx_Wizard.Controls.Add(Me.but_Back)
        Me.gbx_Wizard.Controls.Add(Me.but_End)
        Me.gbx_Wizard.Controls.Add(Me.but_Next)
        Me.gbx_Wizard.Location = New System.Drawing.Point(12, 103)
        Me.gbx_Wizard.Name = "gbx_Wizard"
        Me.gbx_Wizard.Size = New System.Drawing.Size(370, 250)
        Me.gbx_Wizard.TabIndex = 5
        Me.gbx_Wizard.TabStop = False
        Me.gbx_Wizard.Tag = "_ConfigWizard"
        Me.gbx_Wizard.Text = "_ConfigWizard"
        '
        'lbl_Step
        '
        Me.lbl_Step.AutoSize = True
        Me.lbl_Step.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Step.Location = New System.Drawing.Point(113, 77)
        Me.lbl_Step.Name = "lbl_Step"
        Me.lbl_Step.Size = New System.Drawing.Size(92, 13)
        Me.lbl_Step.TabIndex = 3
        Me.lbl_Step.Text = "<Current Step>"
        '
        'lbl_Units
        '
        Me.lbl_Units.AutoSize = True
        Me.lbl_Units.Location = New System.Drawing.Point(79, 107)
        Me.lbl_Units.Name = "lbl_Units"
        Me.lbl_Units.Size = New System.Drawing.Size(31, 13)
        Me.lbl_Units.TabIndex = 4
        Me.lbl_Units.Text = "Units"
        Me.lbl_Units.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbx_Step
        '
        Me.cbx_Step.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbx_Step.FormattingEnabled = True
        Me.cbx_Step.Items.AddRange(New Object() {"General Purpose", "LCS"})
        Me.cbx_Step.Location = New System.Drawing.Point(116, 104)
        Me.cbx_Step.MaxDropDownItems = 10
        Me.cbx_Step.Name = "cbx_Step"
        Me.cbx_Step.Size = New System.Drawing.Size(138, 21)
        Me.cbx_Step.TabIndex = 2
        '
        'but_End
        '
        Me.but_End.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.but_End.Location = New System.Drawing.Point(279, 209)
        Me.but_End.Name = "but_End"
        Me.but_End.Size = New System.Drawing.Size(85, 35)
        Me.but_End.TabIndex = 0
        Me.but_End.Tag = "_End"
        Me.but_End.Text = "_End"
        Me.but_End.UseVisualStyleBackColor = True
        '
        'SaveFileDialog1
        '
        '
        'but_Tongue
        '
        Me.but_Tongue.BackgroundImage = CType(resources.GetObject("but_Tongue.BackgroundImage"), System.Drawing.Image)
        Me.but_Tongue.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.but_Tongue.Location = New System.Drawing.Point(12, 62)
        Me.but_Tongue.Name = "but_Tongue"
        Me.but_Tongue.Size = New System.Drawing.Size(85, 35)
        Me.but_Tongue.TabIndex = 0
        Me.but_Tongue.Tag = "_Language"
        Me.but_Tongue.Text = "_Language"
        Me.but_Tongue.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.but_Tongue.UseVisualStyleBackColor = True
        '
        'pcb_Led
        '
        Me.pcb_Led.Image = My.Resources.Resources.LedOff
        Me.pcb_Led.Location = New System.Drawing.Point(366, 368)
        Me.pcb_Led.Name = "pcb_Led"
        Me.pcb_Led.Size = New System.Drawing.Size(16, 16)
        Me.pcb_Led.TabIndex = 3
        Me.pcb_Led.TabStop = False
        '
        'txb_Message
        '
        Me.txb_Message.BackColor = System.Drawing.SystemColors.Info
        Me.txb_Message.Location = New System.Drawing.Point(103, 360)
        Me.txb_Message.Multiline = True
        Me.txb_Message.Name = "txb_Message"
        Me.txb_Message.ReadOnly = True
        Me.txb_Message.Size = New System.Drawing.Size(257, 33)
        Me.txb_Message.TabIndex = 6
        Me.txb_Message.TabStop = False
        Me.txb_Message.Tag = "_BaseModeMessage"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'but_RetrieveModule
        '
        Me.but_RetrieveModule.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.but_RetrieveModule.Location = New System.Drawing.Point(99, 62)
        Me.but_RetrieveModule.Name = "but_RetrieveModule"
        Me.but_RetrieveModule.Size = New System.Drawing.Size(85, 35)
        Me.but_RetrieveModule.TabIndex = 1
        Me.but_RetrieveModule.Tag = "_RetrieveModule"
        Me.but_RetrieveModule.Text = "_RetrieveModule"
        Me.but_RetrieveModule.UseVisualStyleBackColor = True
        '
        'RfToolForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(378, 655)
        Me.Controls.Add(Me.txb_Message)
        Me.Controls.Add(Me.but_Tongue)
        Me.Controls.Add(Me.gbx_Wizard)
        Me.Controls.Add(Me.pcb_Led)
        Me.Controls.Add(Me.gbx_ConfigReport)
        Me.Controls.Add(Me.but_LoadXml)
        Me.Controls.Add(Me.but_RetrieveModule)
        Me.Controls.Add(Me.but_SaveAs)
        Me.Controls.Add(Me.pan_CompanyLogo)
        Me.Controls.Add(Me.but_Exit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "RfToolForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Dallaza-Lanvidex RF Tool"
        Me.pan_CompanyLogo.ResumeLayout(False)
        Me.pan_CompanyLogo.PerformLayout()
        CType(Me.pcb_CompanyLogo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbx_RadioAntenna, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbx_ConfigReport.ResumeLayout(False)
        Me.gbx_ConfigReport.PerformLayout()
        Me.gbx_Wizard.ResumeLayout(False)
        Me.gbx_Wizard.PerformLayout()
        CType(Me.pcb_Led, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents but_Back As System.Windows.Forms.Button
    Friend WithEvents but_Next As System.Windows.Forms.Button
    Friend WithEvents SerialPort As System.IO.Ports.SerialPort
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents pcb_Led As System.Windows.Forms.PictureBox
    Friend WithEvents txb_Comment As System.Windows.Forms.TextBox
    Friend WithEvents pcb_CompanyLogo As System.Windows.Forms.PictureBox
    Friend WithEvents pan_CompanyLogo As System.Windows.Forms.Panel
    Friend WithEvents pbx_RadioAntenna As System.Windows.Forms.PictureBox
    Friend WithEvents lsv_ConfigReport As System.Windows.Forms.ListView
    Friend WithEvents col_Name As System.Windows.Forms.ColumnHeader
    Friend WithEvents col_Value As System.Windows.Forms.ColumnHeader
    Friend WithEvents gbx_ConfigReport As System.Windows.Forms.GroupBox
    Friend WithEvents cbx_RadioChannel As System.Windows.Forms.ComboBox
    Friend WithEvents lbl_RadioChannel As System.Windows.Forms.Label
    Friend WithEvents but_Exit As System.Windows.Forms.Button
    Friend WithEvents gbx_Wizard As System.Windows.Forms.GroupBox
    Friend WithEvents but_SaveAs As System.Windows.Forms.Button

    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents but_Wizard As System.Windows.Forms.Button
    Friend WithEvents lbl_Step As System.Windows.Forms.Label
    Friend WithEvents lbl_Units As System.Windows.Forms.Label
    Friend WithEvents cbx_Step As System.Windows.Forms.ComboBox
    Friend WithEvents but_End As System.Windows.Forms.Button
    Friend WithEvents but_Tongue As System.Windows.Forms.Button
    Friend WithEvents txb_Message As System.Windows.Forms.TextBox
    Friend WithEvents cbx_ComPort As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents but_LoadXml As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents txb_ConfigDescription As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Description As System.Windows.Forms.Label
    Friend WithEvents lbl_XmlFileName As System.Windows.Forms.Label
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents but_RetrieveModule As System.Windows.Forms.Button
    Friend WithEvents ckb_AdvancedMode As System.Windows.Forms.CheckBox
    Friend WithEvents but_ProgramModule As System.Windows.Forms.Button

End Class
