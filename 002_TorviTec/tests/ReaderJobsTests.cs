/*
 * Runs the window's reader jobs end to end against readers set up per test with Reader, which
 * takes a port, the tag that port offers and optionally silence. Connect ticks the connection for
 * a port and returns any question it raised, and the tests then click buttons by name and compare
 * the lines logged in the information list or in InfoBox2 of the configuration panel. Commands
 * appear in the logs with a leading "> " or as tw lines, followed by the reader's replies and the
 * window's own verdict. Pump waits for replies that come in after a click returns.
 */
using System.Linq;
using System.Windows.Forms;
using DevComponents.DotNetBar;
using Xunit;
using static TorviTec.Tests.Rig;

namespace TorviTec.Tests
{
    /// <summary>
    /// The jobs that talk to the reader, through the port and reader stand-ins.
    /// </summary>
    public class ReaderJobsTests : WindowTests
    {
        /// <summary>
        /// Type code 42 and then the seven-byte UID, the form the tag line carries; type 42 is the
        /// one the window treats as NFC.
        /// </summary>
        const string NfcTag = "42 04A1B2C3D4E5F6";

        /// <summary>
        /// The field holds the timeout as text, so it is given the string "1000", set on the window
        /// opened for each test.
        /// </summary>
        public ReaderJobsTests()
        {
            // A shorter send timeout than the default keeps the commands that wait it out quick.
            frm.GetType().GetField("SendTimeout", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).SetValue(frm, "1000");
        }

        [Fact]
        public void ConnectOverUsbAndBluetoothAndDisconnect()
        {
            // Both ports offer the same NFC tag; COM3 is connected as a plain serial port and COM4
            // as the Bluetooth one.
            Reader("COM3", NfcTag);
            Reader("COM4", NfcTag);

            Connect("COM3");

            Assert.Equal("Reader on", Get<StatusStrip>("statusStrip1").Items[1].Text);
            Assert.Equal("[SNR]:TLB-30 V1.06 S/N:17.0001", Get<LabelX>("lbVersion").Text);
            Assert.True(Get<ButtonX>("btReadTransponder").Enabled);

            // Unticking cbConnect disconnects at once: status, version label and read button all
            // return to their off state.
            Get<CheckBox>("cbConnect").Checked = false;

            Assert.Equal("Reader off", Get<StatusStrip>("statusStrip1").Items[1].Text);
            Assert.Equal("Version", Get<LabelX>("lbVersion").Text);
            Assert.False(Get<ButtonX>("btReadTransponder").Enabled);

            // Connecting over Bluetooth first asks a question saying Bluetooth is turned on, which
            // Connect answers and returns; the connect is then logged.
            Assert.Contains("Bluetooth is turned on", Connect("COM4", bluetooth: true));
            Assert.Equal("Reader on", Get<StatusStrip>("statusStrip1").Items[1].Text);
            Assert.Contains("Connect:COM4", Lines());
        }

        [Fact]
        public void ConnectToAPortWithNoReaderLogsTheErrorAndUnticksConnect()
        {
            // No reader is set up on COM4 and the file of that name is removed, so connecting
            // fails: the error names the port and cbConnect is unticked again.
            System.IO.File.Delete("COM4");

            Connect("COM4");

            Assert.Contains(Lines(), l => l.StartsWith("Error: ") && l.Contains("COM4"));
            Assert.False(Get<CheckBox>("cbConnect").Checked);
            Assert.Equal("Reader off", Get<StatusStrip>("statusStrip1").Items[1].Text);
        }

        [Fact]
        public void ReadTransponderShowsTheTagAndItsTypeAndRepeatsWhileContinuous()
        {
            Reader("COM3", NfcTag);
            Connect("COM3");
            // cbShowExtra adds the tag type's name after the tag line, here 14443 - A for type 42.
            Get<CheckBoxItem>("cbShowExtra").Checked = true;

            Click("btReadTransponder");

            // Date and time in the tag line change with each run, so they are matched as digit
            // patterns.
            Assert.Matches(@"^\[TAG\]:\d\d\.\d\d\.\d\d-\d\d:\d\d-42-04A1B2C3D4E5F6 , Tag-Typ:14443 - A$", Lines().Last());

            // While cbConti is ticked the read repeats; a one-second timer unticks it, so the
            // click returns after several reads, giving more than three tag lines.
            Get<CheckBox>("cbConti").Checked = true;
            var stopper = new Timer { Interval = 1000 };
            stopper.Tick += (sender, e) => { stopper.Stop(); Get<CheckBox>("cbConti").Checked = false; };
            stopper.Start();
            Click("btReadTransponder");

            Assert.True(Lines().Count(l => l.StartsWith("[TAG]")) > 3);
        }

        [Fact]
        public void ReadWithNoTagLogsTheReadersError()
        {
            // An empty tag makes the reader answer [ERR]: NO TAG to both reads, and the NFC read
            // then adds its own No NFC Tag found.
            Reader("COM3", "");
            Connect("COM3");

            Click("btReadTransponder");
            Click("btReadNFC");

            Assert.Equal(new[] { "> Read transponder", "[ERR]: NO TAG", "> Read NFC", "[ERR]: NO TAG", "No NFC Tag found" },
                Lines().Skip(Lines().ToList().IndexOf("> Read transponder")));
        }

        [Fact]
        public void MemoryListStatusAndEraseAfterItsQuestion()
        {
            Reader("COM3", NfcTag);
            Connect("COM3");
            // Two reads leave two tags in the reader's memory, which btMemoryRead lists and
            // btMemoryStatus counts out of 1000.
            Click("btReadTransponder");
            Click("btReadTransponder");

            Click("btMemoryRead");
            Assert.Equal(2, Lines().Count(l => l.StartsWith("[TAG]")));

            Click("btMemoryStatus");
            Assert.Equal("Count of Tags: 2 of 1000", Lines().Last());

            // Answering No to the erase question leaves the count at 2; Yes erases, and the count
            // drops to 0.
            Assert.Equal("Do you want to erase the Transponder-List ?", Answer(() => Click("btMemoryErase"), DialogResult.No));
            Click("btMemoryStatus");
            Assert.Equal("Count of Tags: 2 of 1000", Lines().Last());

            Answer(() => Click("btMemoryErase"), DialogResult.Yes);
            Assert.Equal("- NO ERROR - ", Lines().Last());
            Click("btMemoryStatus");
            Assert.Equal("Count of Tags: 0 of 1000", Lines().Last());
        }

        [Fact]
        public void VersionClockAndLastTransponder()
        {
            Reader("COM3", NfcTag);
            Connect("COM3");
            Click("btReadTransponder");
            // The last tag line is kept so that btLastTransponder can be checked to give the same
            // line back.
            string tag = Lines().Last();

            Click("btSoftwareversion");
            Assert.Equal("[SNR]:TLB-30 V1.06 S/N:17.0001", Lines().Last());
            Click("btSetTime");
            Assert.Equal("- NO ERROR - ", Lines().Last());
            Click("btSetDate");
            Assert.Equal("- NO ERROR - ", Lines().Last());
            Click("btLastTransponder");
            Assert.Equal(tag, Lines().Last());
        }

        [Theory]
        [InlineData("04A1B2C3D4E5F6")]
        // A 55 in the serial number, or across two of its bytes (05 5A), is not the record type.
        [InlineData("04A155C3D4E5F6")]
        [InlineData("04A1B2055AE5F6")]
        public void ReadNfcGivesTheUrlOfItsUriRecord(string uid)
        {
            Reader("COM3", "42 " + uid + " https://example.org/pen");
            Connect("COM3");

            Click("btReadNFC");
            // Waiting 300 lets the later replies of the NFC read arrive before the last two lines
            // are read.
            Pump(300);

            Assert.Equal(new[] { "NFC found", "https://example.org/pen" }, Lines().Skip(Lines().Length - 2));
        }

        [Fact]
        public void ReadNfcOnAnotherTagOrWithoutUriRecordFindsNone()
        {
            // The type 06 tag on COM3 is not NFC, so its read ends at once; the NFC tag on COM4
            // holds no URI record, so its read also ends with No NFC Tag found once the replies
            // are waited for.
            Reader("COM3", "06 3E8000000001");
            Reader("COM4", NfcTag);
            Connect("COM3");
            Click("btReadNFC");
            Assert.Equal("No NFC Tag found", Lines().Last());

            Get<CheckBox>("cbConnect").Checked = false;
            Connect("COM4");
            Click("btReadNFC");
            Pump(300);
            Assert.Equal("No NFC Tag found", Lines().Last());
        }

        [Fact]
        public void WriteNfcWritesTheNdefMessageThatReadGivesBack()
        {
            Reader("COM3", NfcTag);
            Connect("COM3");

            // Index 3 gives key 04 and, with example.net/x, a record of 0x12 = 18 bytes in block
            // 04: D1, 01, payload length 0E, type 55 and the 14 payload bytes, key 04 and the 13
            // characters; block 09 ends it with FE and zero padding.
            Answer(() => Click("btWriteNFC"), DialogResult.OK, dialog =>
            {
                var input = (frmInputNFC)dialog;
                input.cbURL.SelectedIndex = 3;
                input.txtURL.Text = "example.net/x";
            });
            Pump(1500);

            // Each tw write is answered by [ERR]:000, a NO ERROR line and =OK; the seven blocks 03
            // to 09 give seven =OK lines.
            Assert.Equal(new[] { "tw 03 01 E1101200", "[ERR]:000", "- NO ERROR - ", "=OK", "tw 04 01 0312D101", "[ERR]:000", "- NO ERROR - ", "=OK" },
                Lines().SkipWhile(l => !l.StartsWith("tw")).Take(8));
            Assert.Equal(new[] { "tw 05 01 0E550465", "tw 06 01 78616D70", "tw 07 01 6C652E6E", "tw 08 01 65742F78", "tw 09 01 FE000000" },
                Lines().Where(l => l.StartsWith("tw")).Skip(2));
            Assert.Equal(7, Lines().Count(l => l == "=OK"));

            Click("btReadNFC");
            Pump(300);
            Assert.Equal("https://example.net/x", Lines().Last());
        }

        [Fact]
        public void ConfigurationCommandsAnswerOk()
        {
            Reader("COM3", NfcTag);
            Connect("COM3");
            // btSetConfiguration shows the configuration panel, whose log is InfoBox2.
            Click("btSetConfiguration");
            Assert.True(Get<GroupBox>("gPanelConfiguration").Visible);

            Get<TextBox>("txtAutoPowerOff").Text = "10";
            Click("btAutoPowerOff");
            Get<TextBox>("txtBluetoothName").Text = "Pen2";
            Click("btBluetoothName");
            ClickBox(Get<CheckBox>("cbDate"));
            ClickBox(Get<CheckBox>("cbType"));
            Click("btSetTagInfo");
            // Last, since the reader then echoes what it is sent.
            ClickBox(Get<CheckBox>("cbEcho"));
            Click("btEcho");

            string[] log = Lines("InfoBox2");
            Assert.Equal(new[] { "> cw 0E,01", "[ERR]:000", "Set Echo On = OK" }, log.Skip(log.Length - 3));
            Assert.Contains("Set Auto Power Off = OK", log);
            // The name goes through a command mode: $$$ answered CMD, the name and sy,0001 each
            // answered AOK, then --- answered END.
            Assert.Equal(new[] { "> $$$", "CMD", "> s-,Pen2", "AOK", "> sy,0001", "AOK", "> ---", "END", "Set Bluetooth Name  = OK" },
                log.SkipWhile(l => l != "> $$$").Take(9));
            // Tag info is sent as seven cw commands to addresses 31 to 37.
            Assert.Equal(new[] { "> cw 31,83", "> cw 32,2D", "> cw 33,81", "> cw 34,2D", "> cw 35,80", "> cw 36,0D", "> cw 37,00" },
                log.Where(l => l.StartsWith("> cw 3")));
            Assert.Contains("Set Tag Data = OK", log);
            Assert.DoesNotContain("ERROR", log);

            // buttonX1 clears InfoBox2, and btCloseConfig goes back to the information panel.
            Click("buttonX1");
            Assert.Empty(Lines("InfoBox2"));
            Click("btCloseConfig");
            Assert.True(Get<GroupBox>("gPanelInformation").Visible);
        }

        [Fact]
        public void DisplayAndReaderBitsAreSetAndReadBack()
        {
            Reader("COM3", NfcTag);
            Connect("COM3");
            Click("btSetConfiguration");
            // Display on with display off while reading sends cw 03,05, bits 0 and 2; HF with UHF
            // sends cw 09,06, bits 1 and 2. The boxes are then changed, so the check buttons must
            // restore the written values.
            ClickBox(Get<CheckBox>("cbDisplay"));
            ClickBox(Get<CheckBox>("cbDisplayOffReading"));
            Click("btDisplay");
            Get<CheckBox>("cbDisplay").Checked = false;
            Get<CheckBox>("cbDisplayOffReading").Checked = false;
            ClickBox(Get<CheckBox>("cbReaderHF"));
            ClickBox(Get<CheckBox>("cbReaderUHF"));
            Click("btActiveReader");
            // Only HF is unticked here, and it comes back ticked from the reader's value.
            Get<CheckBox>("cbReaderHF").Checked = false;

            Click("btCheckDisplayValue");
            Click("btCheckReaderConfig");

            Assert.Contains("> cw 03,05", Lines("InfoBox2"));
            Assert.Contains("> cw 09,06", Lines("InfoBox2"));
            Assert.Equal(new[] { true, false, true, false }, new[] { "cbDisplay", "cbFont", "cbDisplayOffReading", "cbDisplayHex" }.Select(b => Get<CheckBox>(b).Checked));
            Assert.Equal(new[] { false, true, true }, new[] { "cbReaderLF", "cbReaderHF", "cbReaderUHF" }.Select(b => Get<CheckBox>(b).Checked));
            Assert.True(Get<ButtonItem>("btActiveReader").Checked);
            Assert.Equal("Check reader config = OK", Lines("InfoBox2").Last());
        }

        [Fact]
        public void LowLevelCommandSplitsAtSemicolonsAndSendsOnEnter()
        {
            Reader("COM3", NfcTag);
            Connect("COM3");
            Click("btSetConfiguration");
            var command = Get<TextBox>("txtCommand");
            // The semicolon splits the text into two commands, sent and answered in turn.
            command.Text = "ms;cr 08";

            // OnKeyPress is protected, so it is invoked by reflection with a carriage return to
            // act as Enter.
            typeof(Control).GetMethod("OnKeyPress", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic)
                .Invoke(command, new object[] { new KeyPressEventArgs('\r') });

            // ms reports 0 of 3E8 blocks, 3E8 being 1000 in hex, the same capacity the memory
            // status line shows.
            Assert.Equal(new[] { "> ms", "[MEM] (0 of 3E8 blocks)", "> cr 08", "[C08]:07" }, Lines("InfoBox2"));
        }

        [Fact]
        public void SilentReaderGivesError()
        {
            // COM8 is set up silent and is not among the listed ports, so it is placed in the box
            // directly after choosing connection type 1.
            Reader("COM8", "", silent: true);
            Get<ComboBox>("cbConnection").SelectedIndex = 1;
            Get<ComboBox>("cbComportBox").DataSource = new[] { "COM8|silent" };
            Get<CheckBox>("cbConnect").Checked = true;
            Click("btSetConfiguration");

            // With no answer the command waits out the send timeout, then logs that the reader
            // gave no result, followed by ERROR.
            Click("btAutoPowerOff");

            Assert.Equal(new[] { "Error: No Result from Multipen", "ERROR" }, Lines("InfoBox2").Skip(Lines("InfoBox2").Length - 2));
        }
    }
}
