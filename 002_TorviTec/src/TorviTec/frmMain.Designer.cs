namespace TorviTec
{
	partial class frmMain
	{
		#region Windows Form Designer generated code

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.timer1 = new System.Windows.Forms.Timer(this.components);
			this.SendTimer = new System.Windows.Forms.Timer(this.components);
			this.NFCWriteTimer = new System.Windows.Forms.Timer(this.components);
			this.RecheckTimer = new System.Windows.Forms.Timer(this.components);
			this.SerialPort1 = new System.IO.Ports.SerialPort(this.components);
			this.SFileDialog1 = new System.Windows.Forms.SaveFileDialog();
			this.bar1 = new DevComponents.DotNetBar.Bar();
			this.ExitItem = new DevComponents.DotNetBar.ButtonItem();
			this.InfoItem = new DevComponents.DotNetBar.ButtonItem();
			this.buttonItem5 = new DevComponents.DotNetBar.ButtonItem();
			this.buttonItem1 = new DevComponents.DotNetBar.ButtonItem();
			this.btPortSettings = new DevComponents.DotNetBar.ButtonItem();
			this.cbSound = new DevComponents.DotNetBar.CheckBoxItem();
			this.cbFrage = new DevComponents.DotNetBar.CheckBoxItem();
			this.cbCheckEndCR = new DevComponents.DotNetBar.CheckBoxItem();
			this.cbCheckMemory = new DevComponents.DotNetBar.CheckBoxItem();
			this.cbShowExtra = new DevComponents.DotNetBar.CheckBoxItem();
			this.cbAutoOpenHTML = new DevComponents.DotNetBar.CheckBoxItem();
			this.explorerBar4 = new DevComponents.DotNetBar.ExplorerBar();
			this.labelX2 = new DevComponents.DotNetBar.LabelX();
			this.cbConnection = new System.Windows.Forms.ComboBox();
			this.cbComportBox = new System.Windows.Forms.ComboBox();
			this.cbConnect = new System.Windows.Forms.CheckBox();
			this.btComport = new DevComponents.DotNetBar.ButtonX();
			this.button4 = new System.Windows.Forms.Button();
			this.btSetConfiguration = new DevComponents.DotNetBar.ButtonX();
			this.button2 = new System.Windows.Forms.Button();
			this.button3 = new System.Windows.Forms.Button();
			this.gPanelInformation = new DevComponents.DotNetBar.Controls.GroupPanel();
			this.explorerBar2 = new DevComponents.DotNetBar.ExplorerBar();
			this.btReadTransponder = new DevComponents.DotNetBar.ButtonX();
			this.btMemoryRead = new DevComponents.DotNetBar.ButtonX();
			this.btMemoryErase = new DevComponents.DotNetBar.ButtonX();
			this.btMemoryStatus = new DevComponents.DotNetBar.ButtonX();
			this.btSoftwareversion = new DevComponents.DotNetBar.ButtonX();
			this.btSetTime = new DevComponents.DotNetBar.ButtonX();
			this.btSetDate = new DevComponents.DotNetBar.ButtonX();
			this.btLastTransponder = new DevComponents.DotNetBar.ButtonX();
			this.btReadNFC = new DevComponents.DotNetBar.ButtonX();
			this.cbConti = new System.Windows.Forms.CheckBox();
			this.btWriteNFC = new DevComponents.DotNetBar.ButtonX();
			this.btClearList = new DevComponents.DotNetBar.ButtonX();
			this.btSaveList = new DevComponents.DotNetBar.ButtonX();
			this.lbVersion = new DevComponents.DotNetBar.LabelX();
			this.InfoBox = new System.Windows.Forms.ListBox();
			this.contextMenuStrip1 = new System.Windows.Forms.ContextMenuStrip(this.components);
			this.toolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
			this.gPanelConfiguration = new DevComponents.DotNetBar.Controls.GroupPanel();
			this.explorerBar1 = new DevComponents.DotNetBar.ExplorerBar();
			this.explorerBar5 = new DevComponents.DotNetBar.ExplorerBar();
			this.buttonX1 = new DevComponents.DotNetBar.ButtonX();
			this.btCloseConfig = new DevComponents.DotNetBar.ButtonX();
			this.InfoBox2 = new System.Windows.Forms.ListBox();
			this.exBarGroupEcho = new DevComponents.DotNetBar.ExplorerBarGroupItem();
			this.exBarGroupDisplay = new DevComponents.DotNetBar.ExplorerBarGroupItem();
			this.exBarGroupAutoPowerOff = new DevComponents.DotNetBar.ExplorerBarGroupItem();
			this.exBarGroupBluetoothName = new DevComponents.DotNetBar.ExplorerBarGroupItem();
			this.exBarGroupTagData = new DevComponents.DotNetBar.ExplorerBarGroupItem();
			this.exBarGroupLowLevel = new DevComponents.DotNetBar.ExplorerBarGroupItem();
			this.exBarGroupActiveReader = new DevComponents.DotNetBar.ExplorerBarGroupItem();
			this.cbEcho = new DevComponents.DotNetBar.CheckBoxItem();
			this.btEcho = new DevComponents.DotNetBar.ButtonItem();
			this.cbDisplay = new DevComponents.DotNetBar.CheckBoxItem();
			this.cbFont = new DevComponents.DotNetBar.CheckBoxItem();
			this.cbDisplayOffReading = new DevComponents.DotNetBar.CheckBoxItem();
			this.cbDisplayHex = new DevComponents.DotNetBar.CheckBoxItem();
			this.btDisplay = new DevComponents.DotNetBar.ButtonItem();
			this.btCheckDisplayValue = new DevComponents.DotNetBar.ButtonItem();
			this.txtAutoPowerOff = new DevComponents.DotNetBar.TextBoxItem();
			this.btAutoPowerOff = new DevComponents.DotNetBar.ButtonItem();
			this.txtBluetoothName = new DevComponents.DotNetBar.TextBoxItem();
			this.btBluetoothName = new DevComponents.DotNetBar.ButtonItem();
			this.cbDate = new DevComponents.DotNetBar.CheckBoxItem();
			this.cbTime = new DevComponents.DotNetBar.CheckBoxItem();
			this.cbType = new DevComponents.DotNetBar.CheckBoxItem();
			this.cbUID = new DevComponents.DotNetBar.CheckBoxItem();
			this.btSetTagInfo = new DevComponents.DotNetBar.ButtonItem();
			this.txtCommand = new DevComponents.DotNetBar.TextBoxItem();
			this.cbEnter = new DevComponents.DotNetBar.CheckBoxItem();
			this.cbContiLowLevel = new DevComponents.DotNetBar.CheckBoxItem();
			this.btLowLevelCommand = new DevComponents.DotNetBar.ButtonItem();
			this.cbReaderLF = new DevComponents.DotNetBar.CheckBoxItem();
			this.cbReaderHF = new DevComponents.DotNetBar.CheckBoxItem();
			this.cbReaderUHF = new DevComponents.DotNetBar.CheckBoxItem();
			this.btActiveReader = new DevComponents.DotNetBar.ButtonItem();
			this.btCheckReaderConfig = new DevComponents.DotNetBar.ButtonItem();
			this.statusStrip1 = new System.Windows.Forms.StatusStrip();
			this.toolStripStatusLabel1 = new System.Windows.Forms.ToolStripStatusLabel();
			this.toolStripStatusLabel2 = new System.Windows.Forms.ToolStripStatusLabel();
			this.toolStripStatusLabel3 = new System.Windows.Forms.ToolStripStatusLabel();
			this.toolStripStatusLabel4 = new System.Windows.Forms.ToolStripStatusLabel();
			this.txtRecheckCount = new System.Windows.Forms.ToolStripStatusLabel();
			this.SuspendLayout();
			// 
			// timer1
			// 
			this.timer1.Interval = 1000;
			this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
			// 
			// SendTimer
			// 
			this.SendTimer.Tick += new System.EventHandler(this.SendTimer_Tick);
			// 
			// NFCWriteTimer
			// 
			this.NFCWriteTimer.Tick += new System.EventHandler(this.NFCWriteTimer_Tick);
			// 
			// RecheckTimer
			// 
			this.RecheckTimer.Interval = 500;
			this.RecheckTimer.Tick += new System.EventHandler(this.RecheckTimer_Tick);
			// 
			// SerialPort1
			// 
			this.SerialPort1.DataReceived += new System.IO.Ports.SerialDataReceivedEventHandler(this.SerialPort1_DataReceived);
			// 
			// SFileDialog1
			// 
			this.SFileDialog1.Filter = "txt files (*.txt)|*.txt|All files (*.*)|*.*";
			// 
			// bar1
			// 
			this.bar1.AutoSize = true;
			this.bar1.Dock = System.Windows.Forms.DockStyle.Top;
			this.bar1.Controls.AddRange(new System.Windows.Forms.Control[] {
				this.ExitItem,
				this.InfoItem,
				this.buttonItem5,
				this.buttonItem1,
				this.btPortSettings,
				this.cbSound,
				this.cbFrage,
				this.cbCheckEndCR,
				this.cbCheckMemory,
				this.cbShowExtra,
				this.cbAutoOpenHTML,
			});
			// 
			// ExitItem
			// 
			this.ExitItem.AutoSize = true;
			this.ExitItem.Text = "Exit";
			this.ExitItem.Click += new System.EventHandler(this.ExitItem_Click);
			// 
			// InfoItem
			// 
			this.InfoItem.AutoSize = true;
			this.InfoItem.Text = "Info";
			this.InfoItem.Click += new System.EventHandler(this.InfoItem_Click);
			// 
			// buttonItem5
			// 
			this.buttonItem5.AutoSize = true;
			this.buttonItem5.Text = "About";
			this.buttonItem5.Click += new System.EventHandler(this.buttonItem5_Click);
			// 
			// buttonItem1
			// 
			this.buttonItem1.AutoSize = true;
			this.buttonItem1.Text = "Send Timeout";
			this.buttonItem1.Click += new System.EventHandler(this.buttonItem1_Click);
			// 
			// btPortSettings
			// 
			this.btPortSettings.AutoSize = true;
			this.btPortSettings.Text = "Port settings";
			this.btPortSettings.Click += new System.EventHandler(this.btPortSettings_Click);
			// 
			// cbSound
			// 
			this.cbSound.AutoSize = true;
			this.cbSound.Text = "Sound";
			// 
			// cbFrage
			// 
			this.cbFrage.AutoSize = true;
			this.cbFrage.Text = "Bluetooth connect question";
			// 
			// cbCheckEndCR
			// 
			this.cbCheckEndCR.AutoSize = true;
			this.cbCheckEndCR.Text = "Check End CR";
			// 
			// cbCheckMemory
			// 
			this.cbCheckMemory.AutoSize = true;
			this.cbCheckMemory.Text = "Check memory status";
			// 
			// cbShowExtra
			// 
			this.cbShowExtra.AutoSize = true;
			this.cbShowExtra.Text = "Show extra";
			// 
			// cbAutoOpenHTML
			// 
			this.cbAutoOpenHTML.AutoSize = true;
			this.cbAutoOpenHTML.Text = "Auto open HTML";
			// 
			// explorerBar4
			// 
			this.explorerBar4.Dock = System.Windows.Forms.DockStyle.Left;
			this.explorerBar4.Width = 200;
			this.explorerBar4.Controls.AddRange(new System.Windows.Forms.Control[] {
				this.labelX2,
				this.cbConnection,
				this.cbComportBox,
				this.cbConnect,
				this.btComport,
				this.button4,
				this.btSetConfiguration,
				this.button2,
				this.button3,
			});
			// 
			// labelX2
			// 
			this.labelX2.AutoSize = true;
			this.labelX2.Text = "Connection";
			// 
			// cbConnection
			// 
			this.cbConnection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbConnection.Items.AddRange(new object[] {
				"Bluetooth",
				"USB"});
			this.cbConnection.Width = 180;
			this.cbConnection.SelectedIndexChanged += new System.EventHandler(this.cbConnection_SelectedIndexChanged);
			// 
			// cbComportBox
			// 
			this.cbComportBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbComportBox.Width = 180;
			// 
			// cbConnect
			// 
			this.cbConnect.Text = "Connect";
			this.cbConnect.CheckedChanged += new System.EventHandler(this.cbConnect_CheckedChanged);
			// 
			// btComport
			// 
			this.btComport.AutoSize = true;
			this.btComport.Text = "Show Comports";
			this.btComport.Width = 180;
			this.btComport.Click += new System.EventHandler(this.btShowComport_Click);
			// 
			// button4
			// 
			this.button4.AutoSize = true;
			this.button4.Text = "Port names";
			this.button4.Width = 180;
			this.button4.Click += new System.EventHandler(this.button4_Click);
			// 
			// btSetConfiguration
			// 
			this.btSetConfiguration.AutoSize = true;
			this.btSetConfiguration.Text = "Configuration";
			this.btSetConfiguration.Width = 180;
			this.btSetConfiguration.Click += new System.EventHandler(this.btSetConfiguration_Click);
			// 
			// button2
			// 
			this.button2.AutoSize = true;
			this.button2.Text = "NFC blocks read";
			this.button2.Width = 180;
			this.button2.Click += new System.EventHandler(this.button2_Click);
			// 
			// button3
			// 
			this.button3.AutoSize = true;
			this.button3.Text = "Clear block 05";
			this.button3.Width = 180;
			this.button3.Click += new System.EventHandler(this.button3_Click_1);
			// 
			// gPanelInformation
			// 
			this.gPanelInformation.Dock = System.Windows.Forms.DockStyle.Fill;
			this.gPanelInformation.Text = "Information";
			this.gPanelInformation.Controls.AddRange(new System.Windows.Forms.Control[] {
				this.InfoBox,
				this.lbVersion,
				this.explorerBar2});
			// 
			// explorerBar2
			// 
			this.explorerBar2.Dock = System.Windows.Forms.DockStyle.Left;
			this.explorerBar2.Width = 200;
			this.explorerBar2.Controls.AddRange(new System.Windows.Forms.Control[] {
				this.btReadTransponder,
				this.btMemoryRead,
				this.btMemoryErase,
				this.btMemoryStatus,
				this.btSoftwareversion,
				this.btSetTime,
				this.btSetDate,
				this.btLastTransponder,
				this.btReadNFC,
				this.cbConti,
				this.btWriteNFC,
				this.btClearList,
				this.btSaveList,
			});
			// 
			// btReadTransponder
			// 
			this.btReadTransponder.AutoSize = true;
			this.btReadTransponder.Text = "Read transponder";
			this.btReadTransponder.Tag = 1;
			this.btReadTransponder.Width = 180;
			this.btReadTransponder.Click += new System.EventHandler(this.btReadTransponder_Click);
			// 
			// btMemoryRead
			// 
			this.btMemoryRead.AutoSize = true;
			this.btMemoryRead.Text = "Memory list";
			this.btMemoryRead.Tag = 2;
			this.btMemoryRead.Width = 180;
			this.btMemoryRead.Click += new System.EventHandler(this.btReadTransponder_Click);
			// 
			// btMemoryErase
			// 
			this.btMemoryErase.AutoSize = true;
			this.btMemoryErase.Text = "Memory erase";
			this.btMemoryErase.Tag = 3;
			this.btMemoryErase.Width = 180;
			this.btMemoryErase.Click += new System.EventHandler(this.btReadTransponder_Click);
			// 
			// btMemoryStatus
			// 
			this.btMemoryStatus.AutoSize = true;
			this.btMemoryStatus.Text = "Memory status";
			this.btMemoryStatus.Tag = 4;
			this.btMemoryStatus.Width = 180;
			this.btMemoryStatus.Click += new System.EventHandler(this.btReadTransponder_Click);
			// 
			// btSoftwareversion
			// 
			this.btSoftwareversion.AutoSize = true;
			this.btSoftwareversion.Text = "Software version";
			this.btSoftwareversion.Tag = 5;
			this.btSoftwareversion.Width = 180;
			this.btSoftwareversion.Click += new System.EventHandler(this.btReadTransponder_Click);
			// 
			// btSetTime
			// 
			this.btSetTime.AutoSize = true;
			this.btSetTime.Text = "Set Time";
			this.btSetTime.Tag = 6;
			this.btSetTime.Width = 180;
			this.btSetTime.Click += new System.EventHandler(this.btReadTransponder_Click);
			// 
			// btSetDate
			// 
			this.btSetDate.AutoSize = true;
			this.btSetDate.Text = "Set Date";
			this.btSetDate.Tag = 7;
			this.btSetDate.Width = 180;
			this.btSetDate.Click += new System.EventHandler(this.btReadTransponder_Click);
			// 
			// btLastTransponder
			// 
			this.btLastTransponder.AutoSize = true;
			this.btLastTransponder.Text = "Last transponder";
			this.btLastTransponder.Tag = 8;
			this.btLastTransponder.Width = 180;
			this.btLastTransponder.Click += new System.EventHandler(this.btReadTransponder_Click);
			// 
			// btReadNFC
			// 
			this.btReadNFC.AutoSize = true;
			this.btReadNFC.Text = "Read NFC";
			this.btReadNFC.Tag = 9;
			this.btReadNFC.Width = 180;
			this.btReadNFC.Click += new System.EventHandler(this.btReadTransponder_Click);
			// 
			// cbConti
			// 
			this.cbConti.Text = "Continuous";
			// 
			// btWriteNFC
			// 
			this.btWriteNFC.AutoSize = true;
			this.btWriteNFC.Text = "Write NFC";
			this.btWriteNFC.Width = 180;
			this.btWriteNFC.Click += new System.EventHandler(this.btWriteNFC_Click);
			// 
			// btClearList
			// 
			this.btClearList.AutoSize = true;
			this.btClearList.Text = "Clear list";
			this.btClearList.Width = 180;
			this.btClearList.Click += new System.EventHandler(this.btClearList_Click);
			// 
			// btSaveList
			// 
			this.btSaveList.AutoSize = true;
			this.btSaveList.Text = "Save list";
			this.btSaveList.Width = 180;
			this.btSaveList.Click += new System.EventHandler(this.btSaveList_Click);
			// 
			// lbVersion
			// 
			this.lbVersion.Dock = System.Windows.Forms.DockStyle.Top;
			this.lbVersion.Text = "Version";
			// 
			// InfoBox
			// 
			this.InfoBox.ContextMenuStrip = this.contextMenuStrip1;
			this.InfoBox.Dock = System.Windows.Forms.DockStyle.Fill;
			this.InfoBox.HorizontalScrollbar = true;
			this.InfoBox.IntegralHeight = false;
			// 
			// contextMenuStrip1
			// 
			this.contextMenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.toolStripMenuItem1});
			// 
			// toolStripMenuItem1
			// 
			this.toolStripMenuItem1.Text = "Copy";
			this.toolStripMenuItem1.Click += new System.EventHandler(this.toolStripMenuItem1_Click);
			// 
			// gPanelConfiguration
			// 
			this.gPanelConfiguration.Dock = System.Windows.Forms.DockStyle.Fill;
			this.gPanelConfiguration.Text = "Configuration";
			this.gPanelConfiguration.Controls.AddRange(new System.Windows.Forms.Control[] {
				this.InfoBox2,
				this.explorerBar5,
				this.explorerBar1});
			// 
			// explorerBar1
			// 
			this.explorerBar1.Dock = System.Windows.Forms.DockStyle.Left;
			this.explorerBar1.Width = 280;
			this.explorerBar1.Controls.AddRange(new System.Windows.Forms.Control[] {
				this.exBarGroupEcho,
				this.exBarGroupDisplay,
				this.exBarGroupAutoPowerOff,
				this.exBarGroupBluetoothName,
				this.exBarGroupTagData,
				this.exBarGroupLowLevel,
				this.exBarGroupActiveReader,
			});
			// 
			// explorerBar5
			// 
			this.explorerBar5.Dock = System.Windows.Forms.DockStyle.Top;
			this.explorerBar5.FlowDirection = System.Windows.Forms.FlowDirection.LeftToRight;
			this.explorerBar5.Height = 32;
			this.explorerBar5.Controls.AddRange(new System.Windows.Forms.Control[] {
				this.buttonX1,
				this.btCloseConfig});
			// 
			// buttonX1
			// 
			this.buttonX1.AutoSize = true;
			this.buttonX1.Text = "Clear list";
			this.buttonX1.Click += new System.EventHandler(this.buttonX1_Click);
			// 
			// btCloseConfig
			// 
			this.btCloseConfig.AutoSize = true;
			this.btCloseConfig.Text = "Close configuration";
			this.btCloseConfig.Click += new System.EventHandler(this.btCloseConfig_Click);
			// 
			// InfoBox2
			// 
			this.InfoBox2.Dock = System.Windows.Forms.DockStyle.Fill;
			this.InfoBox2.HorizontalScrollbar = true;
			this.InfoBox2.IntegralHeight = false;
			// 
			// exBarGroupEcho
			// 
			this.exBarGroupEcho.Size = new System.Drawing.Size(250, 76);
			this.exBarGroupEcho.Text = "Echo";
			this.exBarGroupEcho.Controls.AddRange(new System.Windows.Forms.Control[] {
				this.btEcho,
				this.cbEcho,
			});
			// 
			// exBarGroupDisplay
			// 
			this.exBarGroupDisplay.Size = new System.Drawing.Size(250, 180);
			this.exBarGroupDisplay.Text = "Display";
			this.exBarGroupDisplay.Controls.AddRange(new System.Windows.Forms.Control[] {
				this.btCheckDisplayValue,
				this.btDisplay,
				this.cbDisplayHex,
				this.cbDisplayOffReading,
				this.cbFont,
				this.cbDisplay,
			});
			// 
			// exBarGroupAutoPowerOff
			// 
			this.exBarGroupAutoPowerOff.Size = new System.Drawing.Size(250, 76);
			this.exBarGroupAutoPowerOff.Text = "Auto power off";
			this.exBarGroupAutoPowerOff.Controls.AddRange(new System.Windows.Forms.Control[] {
				this.btAutoPowerOff,
				this.txtAutoPowerOff,
			});
			// 
			// exBarGroupBluetoothName
			// 
			this.exBarGroupBluetoothName.Size = new System.Drawing.Size(250, 76);
			this.exBarGroupBluetoothName.Text = "Bluetooth name";
			this.exBarGroupBluetoothName.Controls.AddRange(new System.Windows.Forms.Control[] {
				this.btBluetoothName,
				this.txtBluetoothName,
			});
			// 
			// exBarGroupTagData
			// 
			this.exBarGroupTagData.Size = new System.Drawing.Size(250, 154);
			this.exBarGroupTagData.Text = "Tag data";
			this.exBarGroupTagData.Controls.AddRange(new System.Windows.Forms.Control[] {
				this.btSetTagInfo,
				this.cbUID,
				this.cbType,
				this.cbTime,
				this.cbDate,
			});
			// 
			// exBarGroupLowLevel
			// 
			this.exBarGroupLowLevel.Size = new System.Drawing.Size(250, 128);
			this.exBarGroupLowLevel.Text = "Low level command";
			this.exBarGroupLowLevel.Controls.AddRange(new System.Windows.Forms.Control[] {
				this.btLowLevelCommand,
				this.cbContiLowLevel,
				this.cbEnter,
				this.txtCommand,
			});
			// 
			// exBarGroupActiveReader
			// 
			this.exBarGroupActiveReader.Size = new System.Drawing.Size(250, 154);
			this.exBarGroupActiveReader.Text = "Active reader";
			this.exBarGroupActiveReader.Controls.AddRange(new System.Windows.Forms.Control[] {
				this.btCheckReaderConfig,
				this.btActiveReader,
				this.cbReaderUHF,
				this.cbReaderHF,
				this.cbReaderLF,
			});
			// 
			// cbEcho
			// 
			this.cbEcho.Dock = System.Windows.Forms.DockStyle.Top;
			this.cbEcho.Text = "Echo";
			this.cbEcho.Click += new System.EventHandler(this.cbEcho_Click);
			// 
			// btEcho
			// 
			this.btEcho.Dock = System.Windows.Forms.DockStyle.Top;
			this.btEcho.Text = "Set Echo Off";
			this.btEcho.Click += new System.EventHandler(this.btEcho_Click);
			// 
			// cbDisplay
			// 
			this.cbDisplay.Dock = System.Windows.Forms.DockStyle.Top;
			this.cbDisplay.Text = "Set Display RIGHT";
			this.cbDisplay.Tag = "RIGHT";
			this.cbDisplay.Click += new System.EventHandler(this.cbDisplay_Click);
			// 
			// cbFont
			// 
			this.cbFont.Dock = System.Windows.Forms.DockStyle.Top;
			this.cbFont.Text = "Set Font SMALL";
			this.cbFont.Tag = "SMALL";
			this.cbFont.Click += new System.EventHandler(this.cbFont_Click);
			// 
			// cbDisplayOffReading
			// 
			this.cbDisplayOffReading.Dock = System.Windows.Forms.DockStyle.Top;
			this.cbDisplayOffReading.Text = "Reading Display OFF";
			this.cbDisplayOffReading.Tag = "OFF";
			this.cbDisplayOffReading.Click += new System.EventHandler(this.cbDisplayOffReading_Click);
			// 
			// cbDisplayHex
			// 
			this.cbDisplayHex.Dock = System.Windows.Forms.DockStyle.Top;
			this.cbDisplayHex.Text = "Hexadecimal";
			this.cbDisplayHex.Tag = "hex";
			this.cbDisplayHex.Click += new System.EventHandler(this.cbDisplayHex_Click);
			// 
			// btDisplay
			// 
			this.btDisplay.Dock = System.Windows.Forms.DockStyle.Top;
			this.btDisplay.Text = "Set Display";
			this.btDisplay.Click += new System.EventHandler(this.btDisplay_Click);
			// 
			// btCheckDisplayValue
			// 
			this.btCheckDisplayValue.Dock = System.Windows.Forms.DockStyle.Top;
			this.btCheckDisplayValue.Text = "Check Display";
			this.btCheckDisplayValue.Click += new System.EventHandler(this.btCheckDisplayValue_Click);
			// 
			// txtAutoPowerOff
			// 
			this.txtAutoPowerOff.Dock = System.Windows.Forms.DockStyle.Top;
			this.txtAutoPowerOff.Text = "05";
			// 
			// btAutoPowerOff
			// 
			this.btAutoPowerOff.Dock = System.Windows.Forms.DockStyle.Top;
			this.btAutoPowerOff.Text = "Set Auto Power Off";
			this.btAutoPowerOff.Click += new System.EventHandler(this.btAutoPowerOff_Click);
			// 
			// txtBluetoothName
			// 
			this.txtBluetoothName.Dock = System.Windows.Forms.DockStyle.Top;
			this.txtBluetoothName.Text = "MultiPen";
			// 
			// btBluetoothName
			// 
			this.btBluetoothName.Dock = System.Windows.Forms.DockStyle.Top;
			this.btBluetoothName.Text = "Set Bluetooth Name ";
			this.btBluetoothName.Click += new System.EventHandler(this.btBluetoothName_Click);
			// 
			// cbDate
			// 
			this.cbDate.Dock = System.Windows.Forms.DockStyle.Top;
			this.cbDate.Text = "Date";
			// 
			// cbTime
			// 
			this.cbTime.Dock = System.Windows.Forms.DockStyle.Top;
			this.cbTime.Text = "Time";
			// 
			// cbType
			// 
			this.cbType.Dock = System.Windows.Forms.DockStyle.Top;
			this.cbType.Text = "Type";
			// 
			// cbUID
			// 
			this.cbUID.Dock = System.Windows.Forms.DockStyle.Top;
			this.cbUID.Text = "UID";
			this.cbUID.Checked = true;
			this.cbUID.Click += new System.EventHandler(this.cbUID_Click);
			// 
			// btSetTagInfo
			// 
			this.btSetTagInfo.Dock = System.Windows.Forms.DockStyle.Top;
			this.btSetTagInfo.Text = "Set Tag Data";
			this.btSetTagInfo.Click += new System.EventHandler(this.btSetTagInfo_Click);
			// 
			// txtCommand
			// 
			this.txtCommand.Dock = System.Windows.Forms.DockStyle.Top;
			this.txtCommand.Text = "sv";
			this.txtCommand.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtCommand_KeyPress);
			// 
			// cbEnter
			// 
			this.cbEnter.Dock = System.Windows.Forms.DockStyle.Top;
			this.cbEnter.Text = "CR at the end";
			this.cbEnter.Checked = true;
			// 
			// cbContiLowLevel
			// 
			this.cbContiLowLevel.Dock = System.Windows.Forms.DockStyle.Top;
			this.cbContiLowLevel.Text = "Continuous";
			// 
			// btLowLevelCommand
			// 
			this.btLowLevelCommand.Dock = System.Windows.Forms.DockStyle.Top;
			this.btLowLevelCommand.Text = "Send command";
			this.btLowLevelCommand.Click += new System.EventHandler(this.btLowLevelCommand_Click);
			// 
			// cbReaderLF
			// 
			this.cbReaderLF.Dock = System.Windows.Forms.DockStyle.Top;
			this.cbReaderLF.Text = "LF";
			this.cbReaderLF.Click += new System.EventHandler(this.cbReaderLF_Click);
			// 
			// cbReaderHF
			// 
			this.cbReaderHF.Dock = System.Windows.Forms.DockStyle.Top;
			this.cbReaderHF.Text = "HF";
			this.cbReaderHF.Click += new System.EventHandler(this.cbReaderHF_Click);
			// 
			// cbReaderUHF
			// 
			this.cbReaderUHF.Dock = System.Windows.Forms.DockStyle.Top;
			this.cbReaderUHF.Text = "UHF";
			this.cbReaderUHF.Click += new System.EventHandler(this.cbReaderUHF_Click);
			// 
			// btActiveReader
			// 
			this.btActiveReader.Dock = System.Windows.Forms.DockStyle.Top;
			this.btActiveReader.Text = "Set Reader";
			this.btActiveReader.Click += new System.EventHandler(this.btActiveReader_Click);
			// 
			// btCheckReaderConfig
			// 
			this.btCheckReaderConfig.Dock = System.Windows.Forms.DockStyle.Top;
			this.btCheckReaderConfig.Text = "Check reader config";
			this.btCheckReaderConfig.Click += new System.EventHandler(this.btCheckReaderConfig_Click);
			// 
			// statusStrip1
			// 
			this.statusStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.toolStripStatusLabel1,
				this.toolStripStatusLabel2,
				this.toolStripStatusLabel3,
				this.toolStripStatusLabel4,
				this.txtRecheckCount,
			});
			// 
			// toolStripStatusLabel1
			// 
			this.toolStripStatusLabel1.Text = "Status";
			// 
			// toolStripStatusLabel2
			// 
			this.toolStripStatusLabel2.Text = "Reader off";
			// 
			// toolStripStatusLabel3
			// 
			this.toolStripStatusLabel3.Text = "Time";
			// 
			// toolStripStatusLabel4
			// 
			this.toolStripStatusLabel4.Text = "";
			// 
			// txtRecheckCount
			// 
			this.txtRecheckCount.Text = "0";
			// 
			// frmMain
			// 
			this.ClientSize = new System.Drawing.Size(1000, 680);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
				this.gPanelConfiguration,
				this.gPanelInformation,
				this.explorerBar4,
				this.bar1,
				this.statusStrip1});
			this.Text = "DRADELOR MultiPen";
			this.Load += new System.EventHandler(this.frmMain_Load);
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmMain_FormClosing);
			this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.frmMain_FormClosed);
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		#endregion
	}
}
