<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.lbCounterR = New System.Windows.Forms.Label()
        Me.TXToolStrip = New System.Windows.Forms.ToolStripStatusLabel()
        Me.toolStripStatusLabel7 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.RXToolStrip = New System.Windows.Forms.ToolStripStatusLabel()
        Me.toolStripStatusLabel6 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.RXTXCountToolStrip = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SendTimer = New System.Windows.Forms.Timer(Me.components)
        Me.btComport = New System.Windows.Forms.Button()
        Me.cbDTRBox = New System.Windows.Forms.CheckBox()
        Me.toolStripStatusLabel5 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ComBox = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbRTSBox = New System.Windows.Forms.CheckBox()
        Me.cbConnectCOM = New System.Windows.Forms.CheckBox()
        Me.btClearListBox = New System.Windows.Forms.Button()
        Me.SFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.label4 = New System.Windows.Forms.Label()
        Me.btClearCounter = New System.Windows.Forms.Button()
        Me.spCommandDelay = New System.Windows.Forms.NumericUpDown()
        Me.label2 = New System.Windows.Forms.Label()
        Me.btManual = New System.Windows.Forms.Button()
        Me.groupBox2 = New System.Windows.Forms.GroupBox()
        Me.btSaveFile = New System.Windows.Forms.Button()
        Me.OFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.lbCounterN = New System.Windows.Forms.Label()
        Me.ToolStripStatusLabel4 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InfoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.SerialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cbConti = New System.Windows.Forms.CheckBox()
        Me.cbESC = New System.Windows.Forms.CheckBox()
        Me.cbCR = New System.Windows.Forms.CheckBox()
        Me.cbSendBox = New System.Windows.Forms.ComboBox()
        Me.btSend = New System.Windows.Forms.Button()
        Me.btStopConti = New System.Windows.Forms.Button()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.btLoadCommands = New System.Windows.Forms.Button()
        Me.cbCDInfo = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cbCTSInfo = New System.Windows.Forms.CheckBox()
        Me.cbDSRInfo = New System.Windows.Forms.CheckBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.cbDTRInfo = New System.Windows.Forms.CheckBox()
        Me.cbRTSInfo = New System.Windows.Forms.CheckBox()
        Me.ListBox2 = New System.Windows.Forms.ListBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel3 = New System.Windows.Forms.ToolStripStatusLabel()
        CType(Me.ComBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spCommandDelay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupBox2.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbCounterR
        '
        Me.lbCounterR.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbCounterR.AutoSize = True
        Me.lbCounterR.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCounterR.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lbCounterR.Location = New System.Drawing.Point(320, 367)
        Me.lbCounterR.Name = "lbCounterR"
        Me.lbCounterR.Size = New System.Drawing.Size(17, 18)
        Me.lbCounterR.TabIndex = 99
        Me.lbCounterR.Text = "0"
        '
        'TXToolStrip
        '
        Me.TXToolStrip.Name = "TXToolStrip"
        Me.TXToolStrip.Size = New System.Drawing.Size(13, 17)
        Me.TXToolStrip.Text = "0"
        '
        'toolStripStatusLabel7
        '
        Me.toolStripStatusLabel7.Name = "toolStripStatusLabel7"
        Me.toolStripStatusLabel7.Size = New System.Drawing.Size(63, 17)
        Me.toolStripStatusLabel7.Text = "RX (Bytes):"
        '
        'RXToolStrip
        '
        Me.RXToolStrip.Name = "RXToolStrip"
        Me.RXToolStrip.Size = New System.Drawing.Size(13, 17)
        Me.RXToolStrip.Text = "0"
        '
        'toolStripStatusLabel6
        '
        Me.toolStripStatusLabel6.Name = "toolStripStatusLabel6"
        Me.toolStripStatusLabel6.Size = New System.Drawing.Size(72, 17)
        Me.toolStripStatusLabel6.Text = "Info (TX/RX)"
        '
        'RXTXCountToolStrip
        '
        Me.RXTXCountToolStrip.Name = "RXTXCountToolStrip"
        Me.RXTXCountToolStrip.Size = New System.Drawing.Size(24, 17)
        Me.RXTXCountToolStrip.Text = "0/0"
        '
        'btComport
        '
        Me.btComport.Location = New System.Drawing.Point(181, 16)
        Me.btComport.Name = "btComport"
        Me.btComport.Size = New System.Drawing.Size(103, 23)
        Me.btComport.TabIndex = 67
        Me.btComport.Text = "Show Comports"
        Me.btComport.UseVisualStyleBackColor = True
        '
        'cbDTRBox
        '
        Me.cbDTRBox.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.cbDTRBox.Location = New System.Drawing.Point(11, 46)
        Me.cbDTRBox.Name = "cbDTRBox"
        Me.cbDTRBox.Size = New System.Drawing.Size(49, 19)
        Me.cbDTRBox.TabIndex = 66
        Me.cbDTRBox.Text = "DTR"
        '
        'toolStripStatusLabel5
        '
        Me.toolStripStatusLabel5.Name = "toolStripStatusLabel5"
        Me.toolStripStatusLabel5.Size = New System.Drawing.Size(63, 17)
        Me.toolStripStatusLabel5.Text = "TX (Bytes):"
        '
        'ComBox
        '
        Me.ComBox.Location = New System.Drawing.Point(130, 17)
        Me.ComBox.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.ComBox.Name = "ComBox"
        Me.ComBox.Size = New System.Drawing.Size(45, 20)
        Me.ComBox.TabIndex = 64
        Me.ComBox.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(79, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(67, 14)
        Me.Label1.TabIndex = 63
        Me.Label1.Text = "Comport:"
        '
        'cbRTSBox
        '
        Me.cbRTSBox.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.cbRTSBox.Location = New System.Drawing.Point(69, 46)
        Me.cbRTSBox.Name = "cbRTSBox"
        Me.cbRTSBox.Size = New System.Drawing.Size(49, 19)
        Me.cbRTSBox.TabIndex = 65
        Me.cbRTSBox.Text = "RTS"
        '
        'cbConnectCOM
        '
        Me.cbConnectCOM.Location = New System.Drawing.Point(11, 19)
        Me.cbConnectCOM.Name = "cbConnectCOM"
        Me.cbConnectCOM.Size = New System.Drawing.Size(72, 17)
        Me.cbConnectCOM.TabIndex = 62
        Me.cbConnectCOM.Text = "Connect"
        '
        'btClearListBox
        '
        Me.btClearListBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btClearListBox.Location = New System.Drawing.Point(9, 363)
        Me.btClearListBox.Name = "btClearListBox"
        Me.btClearListBox.Size = New System.Drawing.Size(75, 23)
        Me.btClearListBox.TabIndex = 92
        Me.btClearListBox.Text = "Clear Listbox"
        Me.btClearListBox.UseVisualStyleBackColor = True
        '
        'SFileDialog1
        '
        Me.SFileDialog1.Filter = "txt files (*.txt)|*.txt|All files (*.*)|*.*"
        '
        'label4
        '
        Me.label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.label4.AutoSize = True
        Me.label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label4.Location = New System.Drawing.Point(263, 368)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(57, 16)
        Me.label4.TabIndex = 101
        Me.label4.Text = "Counter:"
        '
        'btClearCounter
        '
        Me.btClearCounter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btClearCounter.Location = New System.Drawing.Point(177, 364)
        Me.btClearCounter.Name = "btClearCounter"
        Me.btClearCounter.Size = New System.Drawing.Size(80, 23)
        Me.btClearCounter.TabIndex = 100
        Me.btClearCounter.Text = "Clear Counter"
        Me.btClearCounter.UseVisualStyleBackColor = True
        '
        'spCommandDelay
        '
        Me.spCommandDelay.Location = New System.Drawing.Point(426, 151)
        Me.spCommandDelay.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.spCommandDelay.Name = "spCommandDelay"
        Me.spCommandDelay.Size = New System.Drawing.Size(55, 20)
        Me.spCommandDelay.TabIndex = 97
        Me.spCommandDelay.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(314, 153)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(106, 13)
        Me.label2.TabIndex = 98
        Me.label2.Text = "Command Delay (ms)"
        '
        'btManual
        '
        Me.btManual.Location = New System.Drawing.Point(432, 179)
        Me.btManual.Name = "btManual"
        Me.btManual.Size = New System.Drawing.Size(99, 23)
        Me.btManual.TabIndex = 95
        Me.btManual.Text = "Command manual"
        Me.btManual.UseVisualStyleBackColor = True
        '
        'groupBox2
        '
        Me.groupBox2.Controls.Add(Me.btComport)
        Me.groupBox2.Controls.Add(Me.ComBox)
        Me.groupBox2.Controls.Add(Me.cbDTRBox)
        Me.groupBox2.Controls.Add(Me.Label1)
        Me.groupBox2.Controls.Add(Me.cbRTSBox)
        Me.groupBox2.Controls.Add(Me.cbConnectCOM)
        Me.groupBox2.Location = New System.Drawing.Point(9, 25)
        Me.groupBox2.Name = "groupBox2"
        Me.groupBox2.Size = New System.Drawing.Size(292, 73)
        Me.groupBox2.TabIndex = 94
        Me.groupBox2.TabStop = False
        Me.groupBox2.Text = "Communication"
        '
        'btSaveFile
        '
        Me.btSaveFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btSaveFile.Location = New System.Drawing.Point(91, 363)
        Me.btSaveFile.Name = "btSaveFile"
        Me.btSaveFile.Size = New System.Drawing.Size(80, 23)
        Me.btSaveFile.TabIndex = 93
        Me.btSaveFile.Text = "Save Listbox"
        Me.btSaveFile.UseVisualStyleBackColor = True
        '
        'OFileDialog1
        '
        Me.OFileDialog1.DefaultExt = "Command.txt"
        Me.OFileDialog1.FileName = "OFileDialog1"
        Me.OFileDialog1.Filter = "txt files (*.txt)|*.txt|All files (*.*)|*.*"
        '
        'lbCounterN
        '
        Me.lbCounterN.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbCounterN.AutoSize = True
        Me.lbCounterN.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCounterN.ForeColor = System.Drawing.Color.Red
        Me.lbCounterN.Location = New System.Drawing.Point(428, 368)
        Me.lbCounterN.Name = "lbCounterN"
        Me.lbCounterN.Size = New System.Drawing.Size(17, 18)
        Me.lbCounterN.TabIndex = 102
        Me.lbCounterN.Text = "0"
        '
        'ToolStripStatusLabel4
        '
        Me.ToolStripStatusLabel4.Name = "ToolStripStatusLabel4"
        Me.ToolStripStatusLabel4.Size = New System.Drawing.Size(31, 17)
        Me.ToolStripStatusLabel4.Text = "1000"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExitToolStripMenuItem, Me.InfoToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(536, 24)
        Me.MenuStrip1.TabIndex = 85
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'InfoToolStripMenuItem
        '
        Me.InfoToolStripMenuItem.Name = "InfoToolStripMenuItem"
        Me.InfoToolStripMenuItem.Size = New System.Drawing.Size(40, 20)
        Me.InfoToolStripMenuItem.Text = "Info"
        '
        'PictureBox1
        '
        Me.PictureBox1.ErrorImage = CType(resources.GetObject("PictureBox1.ErrorImage"), System.Drawing.Image)
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(315, 27)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(189, 114)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 86
        Me.PictureBox1.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cbConti)
        Me.GroupBox1.Controls.Add(Me.cbESC)
        Me.GroupBox1.Controls.Add(Me.cbCR)
        Me.GroupBox1.Controls.Add(Me.cbSendBox)
        Me.GroupBox1.Controls.Add(Me.btSend)
        Me.GroupBox1.Controls.Add(Me.btStopConti)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 98)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(292, 104)
        Me.GroupBox1.TabIndex = 89
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Commands"
        '
        'cbConti
        '
        Me.cbConti.Location = New System.Drawing.Point(6, 54)
        Me.cbConti.Name = "cbConti"
        Me.cbConti.Size = New System.Drawing.Size(81, 20)
        Me.cbConti.TabIndex = 71
        Me.cbConti.Text = "Continuous"
        '
        'cbESC
        '
        Me.cbESC.Location = New System.Drawing.Point(6, 86)
        Me.cbESC.Name = "cbESC"
        Me.cbESC.Size = New System.Drawing.Size(112, 16)
        Me.cbESC.TabIndex = 70
        Me.cbESC.Text = "@ - first character"
        '
        'cbCR
        '
        Me.cbCR.Checked = True
        Me.cbCR.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbCR.Location = New System.Drawing.Point(118, 87)
        Me.cbCR.Name = "cbCR"
        Me.cbCR.Size = New System.Drawing.Size(131, 15)
        Me.cbCR.TabIndex = 69
        Me.cbCR.Text = "CR - last character"
        '
        'cbSendBox
        '
        Me.cbSendBox.BackColor = System.Drawing.SystemColors.Info
        Me.cbSendBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbSendBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cbSendBox.Items.AddRange(New Object() {"sv / show version", "td / read UID Transponder", "ms / show memory status", "md / show memory list of Transpodner", "me / erase memory", "st 12:12    / set time (st HH:MM)", "sd 01.06.16 / set date (sd TT.MM.JJ)"})
        Me.cbSendBox.Location = New System.Drawing.Point(6, 18)
        Me.cbSendBox.Name = "cbSendBox"
        Me.cbSendBox.Size = New System.Drawing.Size(278, 24)
        Me.cbSendBox.TabIndex = 68
        Me.cbSendBox.Text = "sv"
        '
        'btSend
        '
        Me.btSend.Enabled = False
        Me.btSend.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btSend.Location = New System.Drawing.Point(112, 48)
        Me.btSend.Name = "btSend"
        Me.btSend.Size = New System.Drawing.Size(172, 30)
        Me.btSend.TabIndex = 48
        Me.btSend.Text = "Send -> to Reader"
        '
        'btStopConti
        '
        Me.btStopConti.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btStopConti.Location = New System.Drawing.Point(112, 48)
        Me.btStopConti.Name = "btStopConti"
        Me.btStopConti.Size = New System.Drawing.Size(172, 30)
        Me.btStopConti.TabIndex = 72
        Me.btStopConti.Text = "Stop continues"
        Me.btStopConti.UseVisualStyleBackColor = True
        '
        'ListBox1
        '
        Me.ListBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListBox1.HorizontalScrollbar = True
        Me.ListBox1.Location = New System.Drawing.Point(12, 213)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.ScrollAlwaysVisible = True
        Me.ListBox1.Size = New System.Drawing.Size(519, 147)
        Me.ListBox1.TabIndex = 87
        '
        'btLoadCommands
        '
        Me.btLoadCommands.Location = New System.Drawing.Point(310, 178)
        Me.btLoadCommands.Name = "btLoadCommands"
        Me.btLoadCommands.Size = New System.Drawing.Size(105, 24)
        Me.btLoadCommands.TabIndex = 88
        Me.btLoadCommands.Text = "Load Commands"
        '
        'cbCDInfo
        '
        Me.cbCDInfo.AutoCheck = False
        Me.cbCDInfo.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.cbCDInfo.Location = New System.Drawing.Point(368, 5)
        Me.cbCDInfo.Name = "cbCDInfo"
        Me.cbCDInfo.Size = New System.Drawing.Size(50, 16)
        Me.cbCDInfo.TabIndex = 48
        Me.cbCDInfo.Text = "CD"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(139, 13)
        Me.Label3.TabIndex = 47
        Me.Label3.Text = "Port interface pinout/signals"
        '
        'cbCTSInfo
        '
        Me.cbCTSInfo.AutoCheck = False
        Me.cbCTSInfo.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.cbCTSInfo.Location = New System.Drawing.Point(251, 5)
        Me.cbCTSInfo.Name = "cbCTSInfo"
        Me.cbCTSInfo.Size = New System.Drawing.Size(49, 16)
        Me.cbCTSInfo.TabIndex = 46
        Me.cbCTSInfo.Text = "CTS"
        '
        'cbDSRInfo
        '
        Me.cbDSRInfo.AutoCheck = False
        Me.cbDSRInfo.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.cbDSRInfo.Location = New System.Drawing.Point(309, 5)
        Me.cbDSRInfo.Name = "cbDSRInfo"
        Me.cbDSRInfo.Size = New System.Drawing.Size(50, 16)
        Me.cbDSRInfo.TabIndex = 45
        Me.cbDSRInfo.Text = "DSR"
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.Panel1.Controls.Add(Me.cbCDInfo)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.cbCTSInfo)
        Me.Panel1.Controls.Add(Me.cbDSRInfo)
        Me.Panel1.Controls.Add(Me.cbDTRInfo)
        Me.Panel1.Controls.Add(Me.cbRTSInfo)
        Me.Panel1.Controls.Add(Me.ListBox2)
        Me.Panel1.Location = New System.Drawing.Point(8, 392)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(443, 25)
        Me.Panel1.TabIndex = 90
        '
        'cbDTRInfo
        '
        Me.cbDTRInfo.AutoCheck = False
        Me.cbDTRInfo.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.cbDTRInfo.Location = New System.Drawing.Point(199, 5)
        Me.cbDTRInfo.Name = "cbDTRInfo"
        Me.cbDTRInfo.Size = New System.Drawing.Size(51, 16)
        Me.cbDTRInfo.TabIndex = 44
        Me.cbDTRInfo.Text = "DTR"
        '
        'cbRTSInfo
        '
        Me.cbRTSInfo.AutoCheck = False
        Me.cbRTSInfo.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.cbRTSInfo.Location = New System.Drawing.Point(150, 5)
        Me.cbRTSInfo.Name = "cbRTSInfo"
        Me.cbRTSInfo.Size = New System.Drawing.Size(49, 16)
        Me.cbRTSInfo.TabIndex = 43
        Me.cbRTSInfo.Text = "RTS"
        '
        'ListBox2
        '
        Me.ListBox2.Location = New System.Drawing.Point(206, 4)
        Me.ListBox2.Name = "ListBox2"
        Me.ListBox2.Size = New System.Drawing.Size(207, 17)
        Me.ListBox2.TabIndex = 42
        Me.ListBox2.Visible = False
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.ToolStripStatusLabel2, Me.ToolStripStatusLabel3, Me.ToolStripStatusLabel4, Me.toolStripStatusLabel5, Me.TXToolStrip, Me.toolStripStatusLabel7, Me.RXToolStrip, Me.toolStripStatusLabel6, Me.RXTXCountToolStrip})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 428)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(536, 22)
        Me.StatusStrip1.TabIndex = 91
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(39, 17)
        Me.ToolStripStatusLabel1.Text = "Status"
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(66, 17)
        Me.ToolStripStatusLabel2.Text = "Disconnect"
        '
        'ToolStripStatusLabel3
        '
        Me.ToolStripStatusLabel3.Name = "ToolStripStatusLabel3"
        Me.ToolStripStatusLabel3.Size = New System.Drawing.Size(36, 17)
        Me.ToolStripStatusLabel3.Text = "Delay"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(536, 450)
        Me.Controls.Add(Me.lbCounterR)
        Me.Controls.Add(Me.btClearListBox)
        Me.Controls.Add(Me.label4)
        Me.Controls.Add(Me.btClearCounter)
        Me.Controls.Add(Me.spCommandDelay)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.btManual)
        Me.Controls.Add(Me.groupBox2)
        Me.Controls.Add(Me.btSaveFile)
        Me.Controls.Add(Me.lbCounterN)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.btLoadCommands)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "DRADELOR TecTerm V1.1 (MultiPen)"
        CType(Me.ComBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spCommandDelay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupBox2.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents lbCounterR As System.Windows.Forms.Label
    Private WithEvents TXToolStrip As System.Windows.Forms.ToolStripStatusLabel
    Private WithEvents toolStripStatusLabel7 As System.Windows.Forms.ToolStripStatusLabel
    Private WithEvents RXToolStrip As System.Windows.Forms.ToolStripStatusLabel
    Private WithEvents toolStripStatusLabel6 As System.Windows.Forms.ToolStripStatusLabel
    Private WithEvents RXTXCountToolStrip As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Private WithEvents SendTimer As System.Windows.Forms.Timer
    Friend WithEvents btComport As System.Windows.Forms.Button
    Friend WithEvents cbDTRBox As System.Windows.Forms.CheckBox
    Private WithEvents toolStripStatusLabel5 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ComBox As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbRTSBox As System.Windows.Forms.CheckBox
    Friend WithEvents cbConnectCOM As System.Windows.Forms.CheckBox
    Private WithEvents btClearListBox As System.Windows.Forms.Button
    Private WithEvents SFileDialog1 As System.Windows.Forms.SaveFileDialog
    Private WithEvents label4 As System.Windows.Forms.Label
    Private WithEvents btClearCounter As System.Windows.Forms.Button
    Friend WithEvents spCommandDelay As System.Windows.Forms.NumericUpDown
    Private WithEvents label2 As System.Windows.Forms.Label
    Private WithEvents btManual As System.Windows.Forms.Button
    Private WithEvents groupBox2 As System.Windows.Forms.GroupBox
    Private WithEvents btSaveFile As System.Windows.Forms.Button
    Friend WithEvents OFileDialog1 As System.Windows.Forms.OpenFileDialog
    Private WithEvents lbCounterN As System.Windows.Forms.Label
    Friend WithEvents ToolStripStatusLabel4 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InfoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents SerialPort1 As System.IO.Ports.SerialPort
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cbConti As System.Windows.Forms.CheckBox
    Friend WithEvents cbESC As System.Windows.Forms.CheckBox
    Friend WithEvents cbCR As System.Windows.Forms.CheckBox
    Friend WithEvents cbSendBox As System.Windows.Forms.ComboBox
    Friend WithEvents btSend As System.Windows.Forms.Button
    Private WithEvents btStopConti As System.Windows.Forms.Button
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents btLoadCommands As System.Windows.Forms.Button
    Friend WithEvents cbCDInfo As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cbCTSInfo As System.Windows.Forms.CheckBox
    Friend WithEvents cbDSRInfo As System.Windows.Forms.CheckBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cbDTRInfo As System.Windows.Forms.CheckBox
    Friend WithEvents cbRTSInfo As System.Windows.Forms.CheckBox
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel3 As System.Windows.Forms.ToolStripStatusLabel

End Class
