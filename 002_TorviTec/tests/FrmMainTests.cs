/*
 * Drives the main window through its own jobs with no reader talking: the start state and the
 * settings file written on exit, the port lists of the two connection types, the settings dialogs
 * and their round trip through a restart, the list's save, copy, clear and exit question, the
 * handling of partial replies, and the helpers for port values and tag type names. Each test works
 * on the window opened for it, finds controls by name, reaches private members by reflection, and
 * answers each modal dialog through Answer, whose result is compared with the dialog's message or
 * chosen value.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using DevComponents.DotNetBar;
using Xunit;
using static TorviTec.Tests.Rig;

namespace TorviTec.Tests
{
    /// <summary>
    /// The window's own jobs: start, ports, settings, the list.
    /// </summary>
    public class FrmMainTests : WindowTests
    {
        [Fact]
        public void StartShowsTheClockAndTimeoutAndExitWritesTheDefaults()
        {
            // Waiting a little over a second lets the clock in status item 3 fill in before it is
            // read.
            Pump(1100);

            Assert.EndsWith(DateTime.Now.ToLongDateString(), Get<StatusStrip>("statusStrip1").Items[3].Text);
            Assert.Equal("Send Timeout(3000)", Get<ButtonItem>("buttonItem1").Text);
            Assert.Equal("Reader off", Get<StatusStrip>("statusStrip1").Items[1].Text);
            // No settings file exists before exit, so the values shown at start are the built-in
            // defaults and not read from disk.
            Assert.False(File.Exists(IniFile));

            // Exit closes the window and writes the settings, so the default baud rate, send
            // timeout and Bluetooth question appear in the file afterwards.
            Exit();

            Assert.True(frm.IsDisposed);
            string ini = File.ReadAllText(IniFile);
            Assert.Contains("Baudrate=19200", ini);
            Assert.Contains("SendTimeout=3000", ini);
            Assert.Contains("Bluetooth connect question=True", ini);
        }

        [Fact]
        public void ConnectionTypesListTheirPortsAndShowComportsMarksSpp()
        {
            // With the default connection type the port box offers only the Bluetooth port, named
            // after the reader, while the Show Comports dialog lists each port with its
            // description, ending every entry with a carriage return and marking the Bluetooth one
            // with 'SPP'.
            Reader("COM3", "");
            var ports = Get<ComboBox>("cbComportBox");

            Assert.Equal(new[] { "COM4|MultiPen 'RNI-SPP' " }, ports.Items.Cast<object>().Select(i => i.ToString()));
            Assert.Equal("COM4|Standard Serial over Bluetooth link'SPP'\rCOM3|USB Serial Port\r",
                Answer(() => Click("btComport"), DialogResult.OK));

            // Index 1 switches to the other connection type, which lists each port with its plain
            // description; button4 then answers with the bare port name, the part before the bar.
            Get<ComboBox>("cbConnection").SelectedIndex = 1;

            Assert.Equal(new[] { "COM4|Standard Serial over Bluetooth link", "COM3|USB Serial Port" }, ports.Items.Cast<object>().Select(i => i.ToString()));
            Assert.Equal("COM3", Answer(() => Click("button4"), DialogResult.OK));
        }

        [Fact]
        public void SettingsDialogsChangeTheirValuesAndComeBackAfterRestart()
        {
            // The three dialogs are answered in order: a send timeout of 5000, a baud rate of
            // 115200 accepted, then 9600 cancelled, which must leave 115200 in place.
            Answer(() => Click("buttonItem1"), DialogResult.OK, dialog => ((frmInput)dialog).spCommandDelay.Value = 5000);
            Answer(() => Click("btPortSettings"), DialogResult.OK, dialog => dialog.Controls.OfType<ComboBox>().First().Text = "115200");
            Answer(() => Click("btPortSettings"), DialogResult.Cancel, dialog => dialog.Controls.OfType<ComboBox>().First().Text = "9600");
            Get<CheckBoxItem>("cbShowExtra").Checked = true;

            // The new timeout is shown on the button and applied to SendTimer at once, before any
            // restart.
            Assert.Equal("Send Timeout(5000)", Get<ButtonItem>("buttonItem1").Text);
            Assert.Equal(5000, Get<Timer>("SendTimer").Interval);
            Assert.Equal(115200, BaudRate());

            // Exit writes the changed values and Open reads them again, so the checks below prove
            // the round trip.
            Exit();
            Open();

            Assert.Equal("Send Timeout(5000)", Get<ButtonItem>("buttonItem1").Text);
            Assert.Equal(115200, BaudRate());
            Assert.True(Get<CheckBoxItem>("cbShowExtra").Checked);
        }

        [Fact]
        public void SendTimeoutDialogRefusesZero()
        {
            // The dialog starts at the 3000 default, and its spinner's range excludes zero, so
            // setting 0 throws.
            using (var dialog = new frmInput())
            {
                Assert.Equal(3000, dialog.spCommandDelay.Value);
                Assert.Throws<ArgumentOutOfRangeException>(() => dialog.spCommandDelay.Value = 0);
            }
        }

        [Fact]
        public void ListIsSavedCopiedAndClearedAndExitAsksFirst()
        {
            // The file is deleted first, so the saved lines cannot come from an earlier run.
            string saved = Path.GetFullPath("torvitec-list.txt");
            File.Delete(saved);
            // InfoAdd1 is private and is called by reflection to put two lines into the list, the
            // second shaped like a tag reply.
            Call(frm, "InfoAdd1", "first line");
            Call(frm, "InfoAdd1", "[TAG]:15.12.26-10:20-42-04A1B2C3D4E5F6");

            // The save dialog is answered with the full path; the context menu item then puts the
            // tag line on the clipboard.
            Answer(() => Click("btSaveList"), DialogResult.OK, fileName: saved);
            Get<ToolStripMenuItem>("toolStripMenuItem1").PerformClick();

            Assert.Equal(new[] { "first line", "[TAG]:15.12.26-10:20-42-04A1B2C3D4E5F6" }, File.ReadAllLines(saved));
            Assert.Equal("[TAG]:15.12.26-10:20-42-04A1B2C3D4E5F6", Clipboard.GetText());

            Click("btClearList");
            Assert.Empty(Lines());

            // Two info items show messages naming different MultiPen versions, and answering No to
            // the exit question keeps the window open.
            Assert.Contains("MultiPen V1.4", Answer(() => Click("InfoItem"), DialogResult.OK));
            Assert.Contains("MultiPen V1.6", Answer(() => Click("buttonItem5"), DialogResult.OK));
            Assert.Equal("Exit program ?", Answer(() => Click("ExitItem"), DialogResult.No));
            Assert.False(frm.IsDisposed);
        }

        [Fact]
        public void RecheckCountsAReplyLeftWithoutItsLineEnd()
        {
            // A reply with no line end yet is left for RecheckTimer, which counts it and takes no
            // line.
            frm.GetType().GetField("scanline", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).SetValue(frm, "[SNR]:TLB-30 V1.06");

            // A null sender and empty arguments are enough, because the reply is taken from
            // scanline.
            frm.MyDataReceivedCOM(null, EventArgs.Empty);
            // Waiting 800 lets RecheckTimer run: status item 4 shows a count of 1, while the
            // version label keeps its default text, so the unfinished reply is not parsed.
            Pump(800);

            Assert.Equal("1", Get<StatusStrip>("statusStrip1").Items[4].Text);
            Assert.Equal("Version", Get<LabelX>("lbVersion").Text);
        }

        [Fact]
        public void ALineCutAfterTwoWholeOnesWaitsForItsEnd()
        {
            // The first call finds two lines ended by a carriage return and a third without one;
            // GetValue reads what scanline still holds, so appending 4 and the end gives [TAG]:34
            // and not [TAG]:3 and [TAG]:4.
            var scanline = frm.GetType().GetField("scanline", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic);
            scanline.SetValue(frm, "[TAG]:1\r[TAG]:2\r[TAG]:3");
            frm.MyDataReceivedCOM(null, EventArgs.Empty);
            scanline.SetValue(frm, scanline.GetValue(frm) + "4\r");
            frm.MyDataReceivedCOM(null, EventArgs.Empty);

            Assert.Equal(new[] { "[TAG]:1", "[TAG]:2", "[TAG]:34" }, Lines());
        }

        [Fact]
        public void PortValueIsThePartBeforeTheBarAndSelectsItsEntry()
        {
            // The port is the part before the bar; text without a bar, or with nothing before it,
            // falls back to COM1.
            Assert.Equal("COM3", Call(frm, "GetPortValue", "COM3|USB Serial Port"));
            Assert.Equal("COM1", Call(frm, "GetPortValue", "no port here"));
            Assert.Equal("COM1", Call(frm, "GetPortValue", "|name only"));

            Get<ComboBox>("cbConnection").SelectedIndex = 1;
            Call(frm, "SetPortValue", "COM3");
            Assert.Equal("COM3|USB Serial Port", Get<ComboBox>("cbComportBox").Text);
            // A port missing from the list selects the first entry instead of keeping COM3.
            Call(frm, "SetPortValue", "COM9");
            Assert.Equal(0, Get<ComboBox>("cbComportBox").SelectedIndex);
        }

        [Fact]
        public void TypeNamesComeFromTheDecimalCode()
        {
            // The code is read as a decimal string: 42 and 06 name their tag types, 43 is a number
            // with no name, and text that is not a number gives No Tag.
            Assert.Equal("14443 - A", frm.GetTypName("42"));
            Assert.Equal("FDX - B", frm.GetTypName("06"));
            Assert.Equal("unknown", frm.GetTypName("43"));
            Assert.Equal("No Tag", frm.GetTypName("xyz"));
        }

        [Fact]
        public void BadSettingFallsBackToTheDefaultsAndWritesThem()
        {
            // The window is disposed before the file is written, and Open then reads the file.
            frm.Dispose();
            File.WriteAllLines(IniFile, new[] { "Sound=False", "SendTimeout=4000", "Baudrate=fast" });

            Open();

            // One unreadable value, Baudrate=fast, makes all settings fall back: SendTimeout 4000
            // and Sound False are dropped as well, and the defaults are written back to the file.
            Assert.Equal("Send Timeout(3000)", Get<ButtonItem>("buttonItem1").Text);
            Assert.Equal(19200, BaudRate());
            Assert.Contains("Baudrate=19200", File.ReadAllText(IniFile));
            Assert.Contains("Sound=True", File.ReadAllText(IniFile));
        }
    }
}
