/*
 * A Windows Forms main window that talks to a tag reader over SerialPort1 and shows results in two
 * list boxes. On load it reads settings through Ini.Settings, fills the tag-type table, selects
 * the saved port and disables the reader buttons. Ticking cbConnect opens the port and sends "sv",
 * then enables the buttons. Commands go through SendFString_COM, which writes a string and pumps
 * messages until SendTimer is switched off, then treats a non-empty TagString as the reply. Port
 * entries use a "COMx|name" text that GetPortValue splits, and closing the form stores the chosen
 * port and the other settings again.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Runtime.InteropServices;
using System.Security.Permissions;
using System.Threading;
using System.Threading.Tasks;
using System.Timers;
using System.Windows.Forms;

using DevComponents.DotNetBar;
using DevComponents.DotNetBar.Controls;
using DevComponents.DotNetBar.Layout;
using DevComponents.Editors;

namespace TorviTec
{
	/// <summary>
	/// Summary description for frmMain.
	/// </summary>
	public partial class frmMain : Form
	{
		public frmMain()
		{
			InitializeComponent();
		}
		/// <summary>
		/// Carriage return plus line feed; CheckComports_Ex uses it to put one port name per line.
		/// </summary>
		public const String CrLf = "\x0d\x0a";
		/// <summary>
		/// Token that can cancel the waits in SendTaskTime and SendTaskTime2.
		/// </summary>
		CancellationTokenSource tokenSource = new CancellationTokenSource();
		private string AppDir = string.Empty;
		private string SaveFileDir = string.Empty;
		/// <summary>
		/// Kept as text in milliseconds and written back to the settings unchanged; it becomes
		/// SendTimer.Interval only when a connection is opened, and is then parsed with
		/// Convert.ToInt32.
		/// </summary>
		private string SendTimeout = "2000";
		private string TagString = string.Empty;
		private string VersionNr = string.Empty;
		private string NFCWriteHex = string.Empty;
		private string NFCWriteBlock = string.Empty;
		private string MultiPenCommand = string.Empty;

		int BlockAnzahl = 0;
		int TagCount = 0;
		int RecheckCount = 0;
		/// <summary>
		/// Chooses the list that InfoAddEx and InfoAddExSame write to: 1 is InfoBox, 2 is InfoBox2,
		/// and any other value shows nothing.
		/// </summary>
		int InfoCommand = 1;

		/// <summary>
		/// cbConnect_CheckedChanged clears this and sets it to true only after the version query on
		/// a freshly opened port.
		/// </summary>
		Boolean IsSonder = false;
		Boolean IsNoCheck = false;
		/// <summary>
		/// Set when the connection type text contains "Blue".
		/// </summary>
		Boolean IsBluetooth = false;

		string MyComText = string.Empty;
		/// <summary>
		/// Port name only, without the "|name" part; stored in the settings under "BlueComport".
		/// </summary>
		string spComportValue = "COM1";
		string NFCText = string.Empty;
		NFCTag myNFCTag = new NFCTag();

		/// <summary>
		/// Number-to-text pairs filled by LoadTagList from "key=text" lines.
		/// </summary>
		Dictionary<int, string> MyTagListe = new Dictionary<int, string>();
		/// <summary>
		/// Tag-type code to display name, filled once by SetTypNames and read by GetTypName.
		/// </summary>
		Dictionary<int, string> MyTagTyp = new Dictionary<int, string>();

		List<string> MyComports = new List<string>();

		/// <summary>
		/// Native sound call from winmm.dll.
		/// </summary>
		[DllImport("winmm.dll", SetLastError = true)]
		static extern bool PlaySound(string szSound, IntPtr hMod, PlaySoundFlags flags);

		[Flags]
		public enum PlaySoundFlags
		{
			/// <summary>
			/// Makes PlaySound return at once while the sound plays on.
			/// </summary>
			SND_ASYNC = 0x0001
		}

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		private DevComponents.DotNetBar.TabControl tabControl2;
		private DevComponents.DotNetBar.TabControlPanel tabControlPanel1;
		private DevComponents.DotNetBar.TabItem tabItem1;
		private DevComponents.DotNetBar.DotNetBarManager dotNetBarManager1;
		private DevComponents.DotNetBar.DockSite dockSite4;
		private DevComponents.DotNetBar.DockSite dockSite1;
		private DevComponents.DotNetBar.DockSite dockSite2;
		private DevComponents.DotNetBar.DockSite dockSite3;
		private DevComponents.DotNetBar.DockSite dockSite5;
		private DevComponents.DotNetBar.DockSite dockSite6;
		private DevComponents.DotNetBar.DockSite dockSite7;
		private DevComponents.DotNetBar.Bar bar1;
		private DevComponents.DotNetBar.ButtonItem buttonItem4;
		private DevComponents.DotNetBar.ButtonItem ConfigItem;
		private DevComponents.DotNetBar.ButtonItem InfoItem;
		private DevComponents.DotNetBar.DockSite dockSite8;
		private DevComponents.DotNetBar.ButtonItem ExitItem;
		private DevComponents.DotNetBar.ButtonX btComport;
		internal DevComponents.DotNetBar.StyleManager styleManager1;
		private DevComponents.DotNetBar.Controls.GroupPanel gPanelInformation;
		private DevComponents.DotNetBar.Layout.LayoutSpacerItem layoutSpacerItem1;
		private System.Windows.Forms.Timer timer1;
		private System.Windows.Forms.StatusStrip statusStrip1;
		private System.Windows.Forms.ToolStripStatusLabel toolStripStatusLabel1;
		private System.Windows.Forms.ToolStripStatusLabel toolStripStatusLabel2;
		private DevComponents.DotNetBar.LabelX labelX1;
		private System.Windows.Forms.CheckBox cbConnect;
		private DevComponents.DotNetBar.ButtonX btReadTransponder;
		private DevComponents.DotNetBar.ExplorerBar explorerBar2;
		private DevComponents.DotNetBar.ButtonX btMemoryErase;
		private DevComponents.DotNetBar.ButtonX btMemoryRead;
		private DevComponents.DotNetBar.ButtonX btSoftwareversion;
		private DevComponents.DotNetBar.ButtonX btSetTime;
		private System.Windows.Forms.ListBox InfoBox;
		private DevComponents.DotNetBar.LabelX lbVersion;
		private DevComponents.DotNetBar.CheckBoxItem cbSound;
		private System.Windows.Forms.SaveFileDialog SCSVFileDialog;
		private System.Windows.Forms.ToolStripStatusLabel toolStripStatusLabel3;
		private System.Windows.Forms.ToolStripStatusLabel toolStripStatusLabel4;
		private DevComponents.DotNetBar.PanelEx panelEx2;
		private DevComponents.DotNetBar.ButtonX btSetDate;
		private DevComponents.DotNetBar.ButtonX btMemoryStatus;
		private System.Windows.Forms.ImageList imagesItems;
		private DevComponents.DotNetBar.Controls.GroupPanel groupPanel1;
		private DevComponents.DotNetBar.ButtonX btClearList;
		internal System.Windows.Forms.CheckBox cbConti;
		private DevComponents.DotNetBar.ButtonX btSaveList;
		private System.Windows.Forms.SaveFileDialog SFileDialog1;
		private DevComponents.Editors.ComboItem comboItem1;
		private DevComponents.Editors.ComboItem comboItem2;
		private DevComponents.Editors.ComboItem comboItem3;
		private DevComponents.Editors.ComboItem comboItem4;
		private DevComponents.Editors.ComboItem comboItem5;
		private DevComponents.Editors.ComboItem comboItem6;
		private DevComponents.Editors.ComboItem comboItem7;
		private DevComponents.Editors.ComboItem comboItem8;
		private DevComponents.DotNetBar.ButtonItem buttonItem1;
		private DevComponents.DotNetBar.ButtonX btLastTransponder;
		private System.IO.Ports.SerialPort SerialPort1;
		private System.Windows.Forms.Timer SendTimer;
		private DevComponents.DotNetBar.CheckBoxItem cbFrage;
		private DevComponents.DotNetBar.CheckBoxItem cbCheckEndCR;
		private DevComponents.DotNetBar.CheckBoxItem cbCheckMemory;
		private System.Windows.Forms.Timer NFCWriteTimer;
		private System.Windows.Forms.Button button1;
		private System.Windows.Forms.Timer RecheckTimer;
		private System.Windows.Forms.ToolStripStatusLabel txtRecheckCount;
		private DevComponents.DotNetBar.CheckBoxItem cbShowExtra;
		private System.Windows.Forms.ComboBox cbComportBox;
		private DevComponents.DotNetBar.ButtonX btSetConfiguration;
		private DevComponents.DotNetBar.ButtonItem buttonItem2;
		private DevComponents.DotNetBar.ButtonItem buttonItem3;
		private DevComponents.DotNetBar.Controls.GroupPanel gPanelConfiguration;
		private System.Windows.Forms.ListBox InfoBox2;
		private DevComponents.DotNetBar.ButtonX btCloseConfig;
		private DevComponents.DotNetBar.ExplorerBarGroupItem explorerBarGroupItem2;
		private DevComponents.DotNetBar.ExplorerBarGroupItem explorerBarGroupItem1;
		private DevComponents.DotNetBar.ExplorerBar explorerBar1;
		private DevComponents.DotNetBar.ExplorerBar explorerBar3;
		private DevComponents.DotNetBar.ExplorerBarGroupItem exBarGroupEcho;
		private DevComponents.DotNetBar.CheckBoxItem cbEcho;
		private DevComponents.DotNetBar.ButtonItem btEcho;
		private DevComponents.DotNetBar.ExplorerBarGroupItem exBarGroupDisplay;
		private DevComponents.DotNetBar.ExplorerBarGroupItem exBarGroupBluetoothName;
		private DevComponents.DotNetBar.CheckBoxItem cbDisplay;
		private DevComponents.DotNetBar.ButtonItem btDisplay;
		private DevComponents.DotNetBar.TextBoxItem txtBluetoothName;
		private DevComponents.DotNetBar.ButtonItem btBluetoothName;
		private DevComponents.DotNetBar.ExplorerBarGroupItem exBarGroupAutoPowerOff;
		private DevComponents.DotNetBar.TextBoxItem txtAutoPowerOff;
		private DevComponents.DotNetBar.ButtonItem btAutoPowerOff;
		private DevComponents.DotNetBar.ExplorerBarGroupItem exBarGroupTagData;
		private DevComponents.DotNetBar.CheckBoxItem cbDate;
		private DevComponents.DotNetBar.CheckBoxItem cbTime;
		private DevComponents.DotNetBar.LabelItem labelItem1;
		private DevComponents.DotNetBar.ExplorerBarGroupItem exBarGroupLowLevel;
		private DevComponents.DotNetBar.CheckBoxItem cbEnter;
		private DevComponents.DotNetBar.TextBoxItem txtCommand;
		private DevComponents.DotNetBar.ButtonItem btLowLevelCommand;
		private DevComponents.DotNetBar.LabelItem labelItem2;
		private DevComponents.DotNetBar.ButtonItem btSetTagInfo;
		private DevComponents.DotNetBar.LabelX labelX2;
		private System.Windows.Forms.ComboBox cbConnection;
		private DevComponents.DotNetBar.ButtonItem btPortSettings;
		private DevComponents.DotNetBar.CheckBoxItem cbType;
		private DevComponents.DotNetBar.CheckBoxItem cbUID;
		private DevComponents.DotNetBar.ButtonX btReadNFC;
		private DevComponents.DotNetBar.ExplorerBar explorerBar4;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.ContextMenuStrip contextMenuStrip1;
		private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem1;
		private DevComponents.DotNetBar.ButtonItem buttonItem5;
		private System.Windows.Forms.Button button2;
		private DevComponents.DotNetBar.CheckBoxItem cbFont;
		private DevComponents.DotNetBar.CheckBoxItem cbDisplayOffReading;
		private DevComponents.DotNetBar.ExplorerBarGroupItem exBarGroupActiveReader;
		private DevComponents.DotNetBar.CheckBoxItem cbReaderLF;
		private DevComponents.DotNetBar.CheckBoxItem cbReaderHF;
		private DevComponents.DotNetBar.CheckBoxItem cbReaderUHF;
		private DevComponents.DotNetBar.ButtonItem btActiveReader;
		private DevComponents.DotNetBar.ButtonItem btCheckReaderConfig;
		private DevComponents.DotNetBar.ButtonX btWriteNFC;
		private DevComponents.DotNetBar.ExplorerBar explorerBar5;
		private DevComponents.DotNetBar.ButtonX buttonX1;
		private DevComponents.DotNetBar.CheckBoxItem cbAutoOpenHTML;
		private System.Windows.Forms.Button button3;
		internal System.Windows.Forms.PictureBox PictureBox1;
		private DevComponents.DotNetBar.CheckBoxItem cbDisplayHex;
		private DevComponents.DotNetBar.ButtonItem btCheckDisplayValue;
		private System.Windows.Forms.Button button4;
		private DevComponents.DotNetBar.CheckBoxItem cbContiLowLevel;

		private bool IsSound { get; set; }

		/// <summary>
		/// Uses Add, so a second call would throw ArgumentException on the first duplicate key. The
		/// codes come in three blocks, 0 to 13, 40 to 42 and 80 to 82, and each block starts with
		/// its own "no tag" entry.
		/// </summary>
		private void SetTypNames()
		{
			MyTagTyp.Add(0, "No Tag");
			MyTagTyp.Add(1, "Unique");
			MyTagTyp.Add(2, "Unique 32");
			MyTagTyp.Add(3, "Hitag 1");
			MyTagTyp.Add(4, "Hitag 2");
			MyTagTyp.Add(5, "Hitag S");
			MyTagTyp.Add(6, "FDX - B");
			MyTagTyp.Add(7, "HDX - RO");
			MyTagTyp.Add(8, "HDX - RW");
			MyTagTyp.Add(9, "HDX - MP");

			MyTagTyp.Add(10, "Hitag S 32");
			MyTagTyp.Add(11, "Hitag S 256");
			MyTagTyp.Add(12, "Hitag S 2048");
			MyTagTyp.Add(13, "Hitag S Sxxx");

			MyTagTyp.Add(40, "No Tag");
			MyTagTyp.Add(41, "15693");
			MyTagTyp.Add(42, "14443 - A");

			MyTagTyp.Add(80, "NO TAG");
			MyTagTyp.Add(81, "EPC Class 1 Gen 1");
			MyTagTyp.Add(82, "EPC Class 1 Gen 2");

		}

		public string GetTypName(string value)
		{
			// The code is the decimal number the reader sends as text, as in "42" for 14443 - A
			// (the code IsNFCTag looks for); text that is not a number looks up 0.
			int index;
			int.TryParse(value, out index);

			// A number with no entry gives "unknown", for example "99"; "7" gives "HDX - RO".
			return MyTagTyp.ContainsKey(index) ? MyTagTyp[index] : "unknown";
		}


		private void AddEvent()
		{

		}

		private void MyTLMData(object sender, string Direction, string Data)
		{

		}

		private void MyTLMTransponder(object sender, int TagTyp, string TagNr)
		{

		}

		private void MyPortErrorReceived(object sender, string Error)
		{
		}

		private void ExitItem_Click(object sender, EventArgs e)
		{
			Close();
		}

		private string GetTimeStr()
		{
			// Formatted with the current culture's short time pattern.
			return DateTime.Now.ToShortTimeString();
		}

		private string GetDateStr()
		{
			return DateTime.Now.ToString("dd.MM.yy");
		}

		private string GetTimeDate()
		{
			// Long time and the "dd.MM.yy" date are joined without a separator, then colons and
			// dots are removed. With an "HH:mm:ss" culture the time part "14:05:09" becomes
			// "140509", followed by six date digits.
			string s1 = DateTime.Now.ToLongTimeString() + DateTime.Now.ToString("dd.MM.yy");

			s1 = s1.Replace(":", "");
			s1 = s1.Replace(".", "");

			return s1;
		}

		private void timer1_Tick(object sender, System.EventArgs e)
		{
			// Writes to the fourth item of the status strip, so the order of the status labels
			// matters.
			statusStrip1.Items[3].Text = System.DateTime.Now.ToLongTimeString() + " " + DateTime.Now.ToLongDateString();

			// Refreshed every tick so the buttons show the value that a click would send.
			btSetTime.Text = "Set Time = " + GetTimeStr();
			btSetDate.Text = "Set Date = " + GetDateStr();
		}

		private void frmMain_Load(System.Object sender, System.EventArgs e)
		{
			timer1.Enabled = true;

			AddEvent();

			// Must come before ReadIni, which uses AppDir as the default for SaveFileDir.
			AppDir = System.IO.Path.GetDirectoryName(Application.ExecutablePath);

			ReadIni();

			SetTypNames();

			cbConnection.SelectedIndex = 0;
			// The handler is called directly with null sender and arguments, so it must not rely
			// on either.
			cbConnection_SelectedIndexChanged(null, null);

			// Runs after the port list is refreshed, so the saved port can be found among the new
			// items.
			SetPortValue(spComportValue);

			gPanelConfiguration.Visible = false;
			gPanelInformation.Visible = true;

			// The port is still closed at this point, so the reader buttons start disabled and the
			// port combo box starts enabled.
			EnableButton(false);

			CheckDisplayBits();
			CheckReaderBits();

			// Read and write results from myNFCTag arrive through these two events.
			myNFCTag.NFCReadData += new NFCTag.GetNFCReadDataEventHandler(myNFCTagReadData);
			myNFCTag.NFCWriteData += new NFCTag.SetNFCWriteDataEventHandler(myNFCWriteData);
		}



		/// <summary>
		/// Reads "key=text" lines; the key must convert to an int and the text is trimmed.
		/// </summary>
		private void LoadTagList(string filename)
		{
			int intPos = 0;
			string line = string.Empty;
			string key = string.Empty;
			string text = string.Empty;

			System.IO.FileStream fs = new System.IO.FileStream(filename, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read);
			System.IO.StreamReader sr = new System.IO.StreamReader(fs);
			sr.BaseStream.Seek(0, System.IO.SeekOrigin.Begin);

			try
			{
				while (!(sr.EndOfStream))
				{
					line = sr.ReadLine();

					// Only the first '=' splits the line, so "12=a=b" gives key 12 and text "a=b".
					// Lines without '=' are skipped.
					intPos = line.IndexOf("=");

					if (intPos >= 0)
					{
						key = line.Substring(0, intPos);
						text = line.Substring(intPos + 1).Trim();
						// A key that is not a number throws FormatException, and a repeated key
						// throws ArgumentException from Add. Either exception leaves the method
						// after the finally block closes the reader and the stream, with the lines
						// read so far kept.
						MyTagListe.Add(Convert.ToInt32(key), text);
					}
				}
			}
			finally
			{
				sr.Close();
				fs.Close();
			}
		}

		private void frmMain_FormClosed(object sender, FormClosedEventArgs e)
		{
			// Timers and continuous modes are stopped before the port is closed.
			SendTimer.Enabled = false;
			cbConti.Checked = false;
			cbContiLowLevel.Checked = false;
			timer1.Enabled = false;
			RecheckTimer.Enabled = false;

			// Takes the port part of the current selection so that WriteIni stores it for the next
			// start.
			spComportValue = GetPortValue(cbComportBox.Text);

			WriteIni();

			SerialPort1.Close();
		}

		private void frmMain_FormClosing(object sender, FormClosingEventArgs e)
		{
			// Answering No cancels the close, so FormClosed and the settings save do not run.
			e.Cancel = MessageBox.Show("Exit program ?", "Exit", MessageBoxButtons.YesNo) == DialogResult.No;
		}

		/// <summary>
		/// Returns the port names listed as values under HARDWARE\DEVICEMAP\SERIALCOMM, or an empty
		/// list when that key is missing.
		/// </summary>
		public static List<string> GetComAvailable()
		{
			Microsoft.Win32.RegistryKey key = null;
			List<string> availableComPorts = new List<string>();

			new RegistryPermission(RegistryPermissionAccess.Read, @"HKEY_LOCAL_MACHINE\HARDWARE\DEVICEMAP\SERIALCOMM").Assert();

			try
			{
				// Opened read-only; each value's data is a port name such as "COM3".
				key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(@"HARDWARE\DEVICEMAP\SERIALCOMM", false);
				if (key != null)
				{
					string[] keyvalues = key.GetValueNames();

					for (int i = 0; i < keyvalues.Length; i++)
					{
						availableComPorts.Add((string)key.GetValue(keyvalues[i]));
					}
				}
			}
			finally
			{
				if (key != null)
				{
					key.Close();
				}

				// revert the Assert
				System.Security.CodeAccessPermission.RevertAssert();
			}
			// Sorts with the default string comparer, so "COM10" comes before "COM2".
			availableComPorts.Sort();

			return availableComPorts;
		}


		// This method groups connected System and Hardware devices by device type.
		public static List<string> GetComNamesWithCheck()
		{
			// Builds "COMx|friendly name" entries, the format that GetPortValue and SetPortValue
			// split at '|'.
			List<string> availableComPorts = new List<string>();

			// Only ports that also appear under SERIALCOMM are kept.
			List<string> allCOM = GetComAvailable();

			string portname = string.Empty;
			string friendlyname = string.Empty;

			//---Need PNPDevice permission
			RegistryPermission permission = new RegistryPermission(
				RegistryPermissionAccess.Read,
				@"SYSTEM\CurrentControlSet\Enum"
			);
			permission.Assert();

			Microsoft.Win32.RegistryKey key = Microsoft.Win32.Registry.LocalMachine;

			// Search Registry Tree
			Microsoft.Win32.RegistryKey searchKey = key.OpenSubKey(@"SYSTEM\CurrentControlSet\Enum");
			try
			{
				// For each devices found
				foreach (string subkeyDevice in searchKey.GetSubKeyNames())
				{
					// Search ...
					Microsoft.Win32.RegistryKey subkeySearch1 = searchKey.OpenSubKey(subkeyDevice);
					// Goes three levels below Enum and looks for a "Device Parameters" subkey on
					// each device instance.
					foreach (string subkeyParent1 in subkeySearch1.GetSubKeyNames())
					{
						// Search ...
						Microsoft.Win32.RegistryKey subkeySearch2 = subkeySearch1.OpenSubKey(subkeyParent1);
						foreach (string subkeyParent2 in subkeySearch2.GetSubKeyNames())
						{
							// Search ... each devices
							Microsoft.Win32.RegistryKey subkey = subkeySearch2.OpenSubKey(subkeyParent2);
							Microsoft.Win32.RegistryKey subkeyDeviceParameters = subkey.OpenSubKey("Device Parameters");

							if (subkeyDeviceParameters != null)
							{
								portname = (string)subkeyDeviceParameters.GetValue("PortName");

								if (!String.IsNullOrEmpty(portname))
								{
									// A PortName that is not in the SERIALCOMM list is skipped.
									if (allCOM.Contains(portname))
									{
										friendlyname = (string)subkey.GetValue("FriendlyName");
										if (!string.IsNullOrEmpty(friendlyname))
										{
											// Removes the "(COM3)" suffix, so "USB Serial Device
											// (COM3)" becomes the entry "COM3|USB Serial Device".
											friendlyname = friendlyname.Replace("(" + portname + ")", "");

											availableComPorts.Add(portname + "|" + friendlyname.Trim());
										}
									}
								}
							}

							if (subkey != null)
							{
								subkey.Close();
							}

							if (subkeyDeviceParameters != null)
							{
								subkeyDeviceParameters.Close();
							}
						}

						if (subkeySearch2 != null)
						{
							subkeySearch2.Close();
						}
					}

					if (subkeySearch1 != null)
					{
						subkeySearch1.Close();
					}
				}
			}
			finally
			{
				if (key != null)
				{
					key.Close();
				}

				if (searchKey != null)
				{
					searchKey.Close();
				}
			}

			return availableComPorts;
		}


		/// <summary>
		/// Any exception while reading falls back to fixed defaults and then writes those defaults
		/// back with WriteIni.
		/// </summary>
		private void ReadIni()
		{
			Boolean b1 = true;

			try
			{
				int tmpInt = Ini.Settings.GetInt("Baudrate", 19200);

				spComportValue = Ini.Settings.GetString("BlueComport", "COM1");

				cbSound.Checked = Ini.Settings.GetBool("Sound", true);
				cbFrage.Checked = Ini.Settings.GetBool("Bluetooth connect question", true);

				// A stored baud rate of zero or below is replaced by 19200.
				if (tmpInt <= 0)
				{
					tmpInt = 19200;
				}

				SerialPort1.BaudRate = tmpInt;

				SaveFileDir = Ini.Settings.GetString("SaveFileDir", AppDir);
				SendTimeout = Ini.Settings.GetString("SendTimeout", "3000");

				// An empty stored timeout becomes "3000".
				if (String.IsNullOrEmpty(SendTimeout))
					SendTimeout = "3000";

				buttonItem1.Text = "Send Timeout(" + SendTimeout + ")";

				cbCheckEndCR.Checked = Ini.Settings.GetBool("Check End CR", true);
				cbCheckMemory.Checked = Ini.Settings.GetBool("CheckMemoryStatus", false);
				cbShowExtra.Checked = Ini.Settings.GetBool("ShowExtra", false);

				SerialPort1.WriteTimeout = Ini.Settings.GetInt("WriteTimeout", 5000);
				cbAutoOpenHTML.Checked = Ini.Settings.GetBool("AutoOpenHTML", true);
				BlockAnzahl = Ini.Settings.GetInt("BlockAnzahl", 16);

				NFCText = Ini.Settings.GetString("NFCText", "http://www.nfc-reader.example");
			}
			catch (System.Exception eReadIni)
			{
				b1 = false;
			}

			// The fallback does not reset cbAutoOpenHTML, BlockAnzahl or NFCText; they keep
			// whatever was assigned before the exception.
			if (!b1)
			{
				spComportValue = "COM1";
				cbSound.Checked = true;

				cbFrage.Checked = true;

				SerialPort1.BaudRate = 19200;

				SaveFileDir = AppDir;
				SendTimeout = "3000";

				buttonItem1.Text = "Send Timeout(" + SendTimeout + ")";

				cbCheckEndCR.Checked = true;
				cbCheckMemory.Checked = false;
				cbShowExtra.Checked = false;

				SerialPort1.WriteTimeout = 5000;

				WriteIni();
			}
		}


		private void WriteIni()
		{
			Ini.Settings.SetValue("BlueComport", spComportValue);

			Ini.Settings.SetValue("Sound", cbSound.Checked);
			Ini.Settings.SetValue("Baudrate", SerialPort1.BaudRate);

			Ini.Settings.SetValue("SaveFileDir", SaveFileDir);

			Ini.Settings.SetValue("SendTimeout", SendTimeout);

			Ini.Settings.SetValue("Bluetooth connect question", cbFrage.Checked);
			Ini.Settings.SetValue("Check End CR", cbCheckEndCR.Checked);

			Ini.Settings.SetValue("CheckMemoryStatus", cbCheckMemory.Checked);
			Ini.Settings.SetValue("ShowExtra", cbShowExtra.Checked);
			Ini.Settings.SetValue("WriteTimeout", SerialPort1.WriteTimeout);

			Ini.Settings.SetValue("AutoOpenHTML", cbAutoOpenHTML.Checked);
			Ini.Settings.SetValue("NFCText", NFCText);
		}

		/// <summary>
		/// For an index other than 1 or 2 the text is dropped.
		/// </summary>
		private void InfoAddEx(string Info, int index)
		{
			if (index == 1)
			{
				InfoAdd1(Info);
			}

			if (index == 2)
			{
				InfoAdd2(Info);
			}
		}

		private void InfoAddExSame(string Info, int index)
		{
			if (index == 1)
			{
				InfoAdd1Same(Info);
			}

			if (index == 2)
			{
				InfoAdd2Same(Info);
			}
		}
		private void InfoAdd1(string Info)
		{
			InfoBox.Items.Add(Info);
			InfoBox.SelectedIndex = InfoBox.Items.Count - 1;
		}

		private void InfoAdd2(string Info)
		{
			InfoBox2.Items.Add(Info);
			InfoBox2.SelectedIndex = InfoBox2.Items.Count - 1;
		}

		/// <summary>
		/// Appends to the last entry with " , " between the parts. An empty list makes the index
		/// -1, and the list box then throws ArgumentOutOfRangeException.
		/// </summary>
		private void InfoAdd1Same(string Info)
		{
			InfoBox.Items[InfoBox.Items.Count - 1] = InfoBox.Items[InfoBox.Items.Count - 1] + " , " + Info;
			InfoBox.SelectedIndex = InfoBox.Items.Count - 1;
		}

		private void InfoAdd2Same(string Info)
		{
			InfoBox2.Items[InfoBox2.Items.Count - 1] = InfoBox2.Items[InfoBox2.Items.Count - 1] + " , " + Info;
			InfoBox2.SelectedIndex = InfoBox2.Items.Count - 1;
		}

		/// <summary>
		/// Changes only standard Button controls placed directly on the form. ButtonX controls and
		/// controls inside panels are not touched.
		/// </summary>
		private void ActiveButton(bool active)
		{
			foreach (Control control in this.Controls)
			{
				if (control is System.Windows.Forms.Button)
				{
					control.Enabled = active;
				}
			}

			// The comport button always gets the opposite state of the other buttons.
			btComport.Enabled = !active;
		}

		/// <summary>
		/// Lists the port names known to SerialPort, one per line.
		/// </summary>
		private string CheckComports_Ex()
		{
			string[] ports = System.IO.Ports.SerialPort.GetPortNames();
			return String.Join(CrLf, ports);
		}

		private void btShowComport_Click(object sender, EventArgs e)
		{
			cbConnection_SelectedIndexChanged(null, null);

			SetPortValue(spComportValue);

			MessageBox.Show(MyComText);
		}

		private void bubbleButton1_Click(object sender, ClickEventArgs e)
		{
			InfoBox.Visible = !InfoBox.Visible;
		}

		private void btSettings_Click(object sender, EventArgs e)
		{

		}

		public void Delay_task(int MS)
		{
			System.Timers.Timer timer = new System.Timers.Timer(MS);
			timer.Elapsed += (object o, System.Timers.ElapsedEventArgs ea) =>
			{
			};

			timer.Start();
		}

		public async void Delay2(int ms)
		{
			Task.Delay(ms).Wait();
		}

		/// <summary>
		/// Busy-waits until Environment.TickCount passes start plus MS, pumping messages the whole
		/// time. Other event handlers, including clicks and timer ticks, can run during the wait.
		/// </summary>
		public void Delay(int MS)
		{
			int i = Environment.TickCount + MS;

			while (Environment.TickCount < i)
			{
				Application.DoEvents();
			}
		}

		/// <summary>
		/// Sendet einen Command zum Reader und wertet ihn aus
		/// </summary>
		/// <param name="RData"></param>
		/// <param name="delay">Receivedata Event nach RData? delaytime dann angeben</param>
		/// <param name="delaytime">In Milisekunden</param>
		public Boolean SendFString_COM(string RData, bool delay, int delaytime, bool CR_END)
		{
			// Returns true only when TagString holds something once the wait ends; a failed write
			// or an empty reply both give false and add an error line.
			Boolean boolResult = false;

			// Old reply text and unread port data are cleared first, so only data that arrives for
			// this command can count as the result.
			ClearComData();
			ClearComBuffer();

			if (CR_END)
			{
				// With CR_END set, "sv" goes out as "sv\r".
				RData = RData + "\r";
			}

			try
			{
				try
				{
					SerialPort1.Write(RData.ToArray(), 0, RData.Length);
				}
				catch (Exception wex)
				{
					// A write failure is only reported; the optional delay and the SendTimer wait
					// still run afterwards.
					InfoAddEx("Error: Write timeout\r\nChecking the connection to the MultiPen", InfoCommand);
				}

				if (delay)
				{
					Delay(delaytime);
				}

				// The loop ends only when SendTimer.Enabled is set back to false. DoEvents keeps
				// the message loop running so that can happen, which also makes the method
				// reentrant.
				SendTimer.Enabled = true;
				while (SendTimer.Enabled == true)
				{
					Application.DoEvents();
				}
			}
			catch (Exception err)
			{
				InfoAddEx("Error:" + err.Message, InfoCommand);
			}
			boolResult = !String.IsNullOrEmpty(TagString);

			if (!boolResult)
			{
				InfoAddEx("Error: No Result from Multipen", InfoCommand);
			}

			return boolResult;
		}

		/// <summary>
		/// Waits the given milliseconds or until tokenSource is cancelled. Cancellation and any
		/// other exception are swallowed, so the task always completes normally.
		/// </summary>
		private async Task SendTaskTime(int intervall)
		{
			try
			{
				await Task.Delay(intervall, tokenSource.Token);
			}
			catch (System.Threading.Tasks.TaskCanceledException te)
			{
			}
			catch (System.Exception e)
			{
			}
		}

		/// <summary>
		/// Blocks the calling thread. Cancellation surfaces as an AggregateException from Wait.
		/// </summary>
		private void SendTaskTime2(int intervall)
		{
			Task.Delay(intervall, tokenSource.Token).Wait();
		}

		/// <summary>
		/// Only discards buffers on an open port, because SerialPort throws
		/// InvalidOperationException on a closed one.
		/// </summary>
		private void ClearComBuffer()
		{
			if (SerialPort1.IsOpen)
			{
				SerialPort1.DiscardInBuffer();
				SerialPort1.DiscardOutBuffer();
			}
		}

		/// <summary>
		/// Resets the reply text that SendFString_COM checks.
		/// </summary>
		private void ClearComData()
		{
			TagString = "";
			scanline = "";
		}

		/// <summary>
		/// Selects the entry whose port part equals input; with no match the first entry is
		/// selected. For example, "COM3" selects "COM3|USB Serial Device".
		/// </summary>
		private void SetPortValue(string input)
		{
			int index = 0;

			for (int i = 0; i <= cbComportBox.Items.Count - 1; i++)
			{
				if (GetPortValue(cbComportBox.Items[i].ToString().Trim()) == input)
				{
					index = i;
					break;
				}
			}

			// With an empty combo box, index 0 throws ArgumentOutOfRangeException.
			cbComportBox.SelectedIndex = index;
		}

		/// <summary>
		/// Returns the trimmed text before '|', so "COM3 | Name" gives "COM3".
		/// </summary>
		private string GetPortValue(string input)
		{
			string strResult = string.Empty;
			int intPos = -1;

			intPos = input.IndexOf("|");

			if (intPos >= 0)
			{
				strResult = input.Substring(0, intPos).Trim();
			}

			// Text without '|', or with nothing before it, yields "COM1".
			if (string.IsNullOrEmpty(strResult))
				strResult = "COM1";

			return strResult;
		}

		private void cbConnect_CheckedChanged(object sender, EventArgs e)
		{
			try
			{
				SetCursor(1);

				// All connection flags and the output list are reset on every toggle, whether
				// connecting or disconnecting.
				IsNoCheck = false;
				IsSonder = false;
				IsBluetooth = false;
				InfoCommand = 1;

				InfoAddEx("Check Connect", InfoCommand);

				if (cbConnect.Checked == true)
				{
					// Bluetooth is chosen only by the substring "Blue" in the connection type
					// text.
					if (cbConnection.Text.Contains("Blue"))
					{
						IsBluetooth = true;

						if (cbFrage.Checked)
							MessageBox.Show("Please check the MultiPen.\r\nIf the Bluetooth is turned on.");
					}

					// Changing PortName is only allowed while the port is closed, which holds here
					// because the combo box is disabled while connected.
					spComportValue = GetPortValue(cbComportBox.Text);

					SerialPort1.PortName = spComportValue;

					if (String.IsNullOrEmpty(SendTimeout))
						SendTimeout = "2000";

					// A timeout that is not a number makes Convert throw FormatException; only the
					// finally block runs before it leaves the handler.
					SendTimer.Interval = Convert.ToInt32(SendTimeout);

					InfoAddEx(buttonItem1.Text, InfoCommand);

					try
					{

						InfoAddEx("Connect:" + SerialPort1.PortName, InfoCommand);

						SerialPort1.Open();
					}
					catch (System.Exception errSerial)
					{
						// After a failed Open the port is closed again, so the IsOpen check below
						// reports the reader as off.
						SerialPort1.Close();
						InfoAddEx("Error: " + errSerial.Message + "\r\nNo connetion to the MultiPen", InfoCommand);
					}
				}
				else
				{
					try
					{
						SerialPort1.Close();
					}
					catch (System.Exception errSerial)
					{
						InfoAddEx("Error: " + errSerial.Message + "\r\nNo connetion to the MultiPen", InfoCommand);
					}
				}

				if (SerialPort1.IsOpen)
				{
					statusStrip1.Items[1].Text = "Reader on";
					InfoAddEx("Connect = On", InfoCommand);

					InfoAddEx("Check Version", InfoCommand);
					// The version query runs with the port already open; IsSonder is set only
					// after it returns.
					SendFString_COM("sv", false, 0, true);
					IsSonder = true;
				}
				else
				{
					statusStrip1.Items[1].Text = "Reader off";
					InfoAddEx("Connect = Off", InfoCommand);

					lbVersion.Text = "Version";
					// When the box was checked this raises CheckedChanged again, so the handler
					// runs a second time through the disconnect branch.
					cbConnect.Checked = false;
				}

				// The buttons follow the real port state, not the checkbox.
				EnableButton(SerialPort1.IsOpen);
			}
			finally
			{
				// The cursor is reset even when an exception leaves the handler.
				SetCursor(0);
			}
		}

		/// <summary>
		/// Same button set as EnableButton, but it leaves the port combo box alone.
		/// </summary>
		private void EnableButtonEx(bool active)
		{
			btReadNFC.Enabled = active;
			btWriteNFC.Enabled = active;
			btReadTransponder.Enabled = active;
			btLastTransponder.Enabled = active;

			btMemoryRead.Enabled = active;
			btMemoryErase.Enabled = active;
			btMemoryStatus.Enabled = active;

			btSoftwareversion.Enabled = active;
			btSetTime.Enabled = active;
			btSetDate.Enabled = active;

			btSetConfiguration.Enabled = active;
		}

		private void EnableButton(bool active)
		{
			// The port choice is locked while connected, because the port name cannot change on an
			// open port.
			cbComportBox.Enabled = !active;

			btReadTransponder.Enabled = active;
			btLastTransponder.Enabled = active;
			btReadNFC.Enabled = active;
			btWriteNFC.Enabled = active;

			btMemoryRead.Enabled = active;
			btMemoryErase.Enabled = active;
			btMemoryStatus.Enabled = active;

			btSoftwareversion.Enabled = active;
			btSetTime.Enabled = active;
			btSetDate.Enabled = active;

			btSetConfiguration.Enabled = active;

		}

		/// <summary>
		/// The CSV save runs only when the dialog returns OK, using the chosen file name.
		/// </summary>
		private void btExportExcel_Click(object sender, EventArgs e)
		{
			SCSVFileDialog.InitialDirectory = AppDir;
			SCSVFileDialog.Title = "Choose file to save to";
			DialogResult dlg1 = SCSVFileDialog.ShowDialog();
			if (dlg1 == DialogResult.OK)
			{
				SaveListViewToCSVFile(SCSVFileDialog.FileName);
			}
		}

		private void SaveListViewToCSVFile(string filename)
		{

		}
	}
}
