/*
 * Event handlers and helpers of the main form that drive a reader over a serial port. Buttons send
 * short text commands through SendFString_COM and set MultiPenCommand and InfoCommand, which tell
 * ComRec how to read the replies. Incoming text is read on the port's thread, appended to scanline
 * on the UI thread and split at CR into lines for ComRec, and RecheckTimer later flushes any part
 * left behind. ComRec logs each line it does not skip, fills the configuration checkboxes in
 * configuration mode (InfoCommand 2), and otherwise handles error, version, memory and NFC
 * replies, passing NFC data into myNFCTag. Other parts list Bluetooth and USB COM ports through
 * WMI and the registry, pack display options into a hex code, and run configuration commands that
 * check each reply held in TagString.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.Management;
using System.IO.Ports;
using System.Diagnostics;
using System.Runtime.InteropServices;
using System.Threading;
using DevComponents.DotNetBar;
using Microsoft.Win32;
using System.Text.RegularExpressions;
using System.IO; 

namespace TorviTec
{
    public partial class frmMain : Form
    {

      

        private void bubbleButton6_Click(object sender, DevComponents.DotNetBar.ClickEventArgs e)
        {
            if (MessageBox.Show("Clear List ?", "Transponder List", MessageBoxButtons.YesNo) == DialogResult.Yes)
            {

            }
        }

        private void btCleartext_Click(object sender, EventArgs e)
        {
            InfoBox.Items.Clear();
        }

        private void bubbleButton2_Click(object sender, DevComponents.DotNetBar.ClickEventArgs e)
        {
            InfoBox.Items.Clear();
        }


        /// <summary>
        /// Index 0 restores the default cursor and 1 shows the wait cursor; any other value leaves
        /// the cursor as it is.
        /// </summary>
        public void SetCursor(int Index)
        {
            if (Index == 0)
            {
                Cursor.Current = Cursors.Default;

            }

            if (Index == 1)
            {
                Cursor.Current = Cursors.WaitCursor;
            }
        }

        /// <summary>
        /// Shared handler for the reader buttons: the button's Tag picks the command. The loop
        /// repeats the command every 100 ms while cbConti stays checked; every case except 1
        /// unchecks it, so only the single-tag read ("td") can run continuously.
        /// </summary>
        private void btReadTransponder_Click(object sender, EventArgs e)
        {
            // Resets the per-command state before anything is sent, so that a reply still being
            // parsed from the last command is not read under its old MultiPenCommand.
            myNFCTag.Clear();
            IsNoCheck = false;
            IsSonder = false;
            MultiPenCommand = "sv";
            RecheckTimer.Enabled = false;
            InfoCommand = 1;
            if (!SerialPort1.IsOpen)
            {
                MessageBox.Show("Please connect first.");
                return;
            }
            // A button with no Tag gives Convert.ToInt32(null) = 0, which matches no case, so only
            // the caption is logged and the loop ends.
            int Index = Convert.ToInt32((sender as DevComponents.DotNetBar.ButtonX).Tag);
            string Caption = (sender as DevComponents.DotNetBar.ButtonX).Text;

            InfoAddEx("> " + Caption, InfoCommand);
            try
            {
                do
                {
                    IsSound = true;
                    TagCount = 0;

                    // MultiPenCommand is set before each send because ComRec decides how to read
                    // the reply from it.
                    switch (Index)
                    {
                        case 1:
                            {
                                MultiPenCommand = "td";
                                SetCursor(1);
                                EnableButtonEx(false);
                                SendFString_COM("td", false, 0, true);
                            }
                            break;

                        case 2:
                            {
                                InfoAddEx("Get the Transponder-List", InfoCommand);
                                MultiPenCommand = "md";
                                IsSound = false;
                                EnableButtonEx(false);
                                cbConti.Checked = false;
                                InfoBox.Items.Clear();
                                SendFString_COM("md", false, 0, true);
                            }
                            break;

                        case 3:
                            {
                                MultiPenCommand = "me";
                                EnableButtonEx(false);
                                cbConti.Checked = false;
                                // If the user answers No, nothing is sent, but the buttons stay
                                // disabled until the finally block.
                                if (MessageBox.Show("Do you want to erase the Transponder-List ?", "Erase Memory", MessageBoxButtons.YesNo) == System.Windows.Forms.DialogResult.Yes)
                                {
                                    SetCursor(1);
                                    SendFString_COM("me", false, 0, true);
                                }

                            }
                            break;

                        case 4:
                            {
                                MultiPenCommand = "ms";
                                EnableButtonEx(false);
                                cbConti.Checked = false;
                                SetCursor(1);
                                SendFString_COM("ms", false, 0, true);
                            }
                            break;

                        case 5:
                            {
                                MultiPenCommand = "sv";
                                EnableButtonEx(false);
                                cbConti.Checked = false;
                                SetCursor(1);
                                SendFString_COM("sv", false, 0, true);
                            }
                            break;

                        case 6:
                            {
                                MultiPenCommand = "st";
                                EnableButtonEx(false);
                                cbConti.Checked = false;
                                SetCursor(1);
                                // The current time string is appended as the argument of the "st"
                                // command, and the date string of "sd" below is built the same
                                // way.
                                SendFString_COM("st " + GetTimeStr(), false, 0, true);
                            }
                            break;

                        case 7:
                            {
                                MultiPenCommand = "sd";
                                EnableButtonEx(false);
                                cbConti.Checked = false;
                                SetCursor(1);
                                SendFString_COM("sd " + GetDateStr(), false, 0, true);
                            }
                            break;

                        case 8:
                            {
                                MultiPenCommand = "mr";
                                EnableButtonEx(false);
                                cbConti.Checked = false;
                                SetCursor(1);
                                SendFString_COM("mr", false, 0, true);
                            }
                            break;

                        // Two steps: "td" first reads the tag ID under "nfc1", and only if that
                        // reply looks like an NFC tag is the block read sent under "nfc2".
                        case 9: //NFC read

                            IsSound = false;
                            EnableButtonEx(false);
                            cbConti.Checked = false;
                            SetCursor(1);
                            MultiPenCommand = "nfc1";
                            SendFString_COM("td", false, 0, true);  //get first if NFC
                            if (IsBluetooth) Delay(1000);

                            // TagString holds whatever reply line ComRec processed last, so this
                            // check relies on the "td" reply having been handled by the time
                            // SendFString_COM returns, or after the extra Bluetooth delay.
                            if (!string.IsNullOrEmpty(TagString))
                            {
                                if (TagString.Contains("[TAG]"))
                                {
                                    if (IsNFCTag(TagString))
                                    {
                                        MultiPenCommand = "nfc2";
                                        InfoAddEx("Read NdefMessage...", 1);
                                        // BlockAnzahl is sent as two hex digits, so 16 gives "tr
                                        // 00 10".
                                        SendFString_COM("tr 00 " + BlockAnzahl.ToString("X2"), false, 0, true);
                                        if (IsBluetooth) Delay(1000);
                                    }
                                    else
                                        InfoAddEx("No NFC Tag found", 1);

                                }
                                else
                                    InfoAddEx("No NFC Tag found", 1);
                            }

                            break;

                        case 10: //NFC Erase
                            IsSound = false;
                            EnableButtonEx(false);
                            cbConti.Checked = false;
                            SetCursor(1);
                            MultiPenCommand = "nfc1";
                            SendFString_COM("td", false, 0, true);  //get first if NFC

                            // Unlike case 9, any reply that is not "[ERR]: NO TAG" goes on to the
                            // "tr 00 10" command, without checking the tag type.
                            if (!string.IsNullOrEmpty(TagString))
                            {
                                if (!TagString.Contains("[ERR]: NO TAG"))
                                {
                                    MultiPenCommand = "nfc2";
                                    SendFString_COM("tr 00 10", false, 0, true);
                                }
                                else
                                {
                                    InfoAddEx("No NFC Tag found", 1);
                                }
                            }

                            break;

                    }

                    // Lets the form process queued messages between rounds, including the
                    // BeginInvoke calls from SerialPort1_DataReceived and a click that unchecks
                    // cbConti to end the loop.
                    Application.DoEvents();

                    if (cbConti.Checked)
                    {
                        Delay(100);
                    }

                } while (cbConti.Checked);

            }
            finally
            {
                // Runs on every way out of the loop, including an exception, so the buttons and
                // cursor are always restored.
                EnableButtonEx(true);
                SetCursor(0);
            }
        }
        
         /// <summary>
         /// Handler for data delivered by the NFC tag reader. NFC data is logged, kept in NFCText
         /// and, when cbAutoOpenHTML is checked, opened with the shell if it parses as an absolute
         /// http or https address; other data is only logged.
         /// </summary>
         private void myNFCTagReadData(object sender, string Data, bool isnfc)
        {
            if (isnfc)
            {
                InfoAddEx("NFC found", 1);
                InfoAddEx(Data, 1);

                if (cbAutoOpenHTML.Checked)
                {
                    Uri link;
                    // Only absolute http and https URIs pass, so text that is not a web address,
                    // or one with another scheme, is shown but not started.
                    if (Uri.TryCreate(Data.Trim(), UriKind.Absolute, out link)
                        && (link.Scheme == Uri.UriSchemeHttp || link.Scheme == Uri.UriSchemeHttps))
                    {
                        System.Diagnostics.Process.Start(link.AbsoluteUri);
                    }

                }
                NFCText = Data;
            }
            else
            {
                InfoAddEx(Data, 1);
            }

        }

        private void myNFCWriteData(object sender, string Data, string Blocknr, string Blocklength)
        {
            NFCWriteHex = Data;
            NFCWriteBlock = Blocknr;
            // The write runs later on NFCWriteTimer's tick, outside the event that delivered the
            // data.
            NFCWriteTimer.Enabled = true;
        }

        private void SendDataToNFC(string nfcdata)
        {
            SendFString_COM(nfcdata, false, 0, true);
        }

        /// <summary>
        /// Pads a hex string with "00" until its length is a multiple of 8 characters (four bytes),
        /// so it fills whole blocks: "ABCDEF" (6 characters) becomes "ABCDEF00", while a string of
        /// 16 characters comes back unchanged.
        /// </summary>
        private string GetFillUp(string data)
        {
            string result = data;

            try
            {
                while (true)
                {
                    if (data.Length % 8 == 0)
                    {
                        result = data;
                        break;
                    }
                    else
                    {
                        data += "00";
                    }
                }
            }
            catch (Exception ex)
            {
            }


            return result;
        }

        private void CheckNFCData(string tagString)
        {
            int count = tagString.Length;
            char[] ncfchars = tagString.ToCharArray();

        }

        private void InfoItem_Click(object sender, EventArgs e)
        {
            // Shows a fixed information text with GetTimeDate() appended.
            MessageBox.Show("Sample Devices GmbH\r\nwww.sample-devices.example\r\n(c)2017 / (19.01.2017 1931)\r\nDRADELOR MultiPen V1.4\r" + GetTimeDate());
        }

        private void btClearList_Click(object sender, EventArgs e)
        {
            InfoBox.Items.Clear();
        }

        private void bar1_ItemClick(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Writes every InfoBox entry as one line of text. FileMode.Create replaces an existing
        /// file of that name, so the file ends up holding only the current list.
        /// </summary>
        private void WriteListBoxToFile(string filename)
        {
            FileStream fs = new FileStream(filename, FileMode.Create, FileAccess.Write);
            StreamWriter m_streamWriter = new StreamWriter(fs);
            m_streamWriter.BaseStream.Seek(0, SeekOrigin.Begin);
            for (int u = 0; u <= InfoBox.Items.Count - 1; u++)
            {
                m_streamWriter.WriteLine(InfoBox.Items[u].ToString());
            }
            m_streamWriter.Close();
            fs.Close();

        }

        private void btSaveList_Click(object sender, EventArgs e)
        {
            SFileDialog1.InitialDirectory = SaveFileDir;
            if (SFileDialog1.ShowDialog() == DialogResult.OK)
            {
                WriteListBoxToFile(SFileDialog1.FileName);
                // The folder is remembered only after the write has returned, so the next save
                // dialog opens in the folder just used.
                SaveFileDir = System.IO.Path.GetDirectoryName(SFileDialog1.FileName);
            }
        }

        /// <summary>
        /// Edits the send timeout in a dialog. SendTimeout is kept as a string and converted both
        /// for the spin control and for SendTimer.Interval, so the label, the field and the timer
        /// stay in step.
        /// </summary>
        private void buttonItem1_Click(object sender, EventArgs e)
        {
            frmInput f = new frmInput();

            f.spCommandDelay.Value = Convert.ToInt32(SendTimeout);
            if (f.ShowDialog(this) == DialogResult.OK)
            {
                SendTimeout = f.spCommandDelay.Value.ToString();
                buttonItem1.Text = "Send Timeout(" + SendTimeout + ")";
                SendTimer.Interval = Convert.ToInt32(SendTimeout);
            }

            if (f != null)
            {
                f.Dispose();
                f = null;
            }

        }

        /// <summary>
        /// SendTimer is one-shot: it turns itself off on its first tick, and MyDataReceivedCOM also
        /// turns it off as soon as data arrives.
        /// </summary>
        private void SendTimer_Tick(object sender, EventArgs e)
        {
            SendTimer.Enabled = false;
        }


        /// <summary>
        /// Receive buffer. Text from the port is appended here on the UI thread and removed line by
        /// line as it is parsed; an unfinished line stays until a later event or RecheckTimer
        /// completes it.
        /// </summary>
        string scanline = "";

        private void SerialPort1_DataReceived(object sender, System.IO.Ports.SerialDataReceivedEventArgs e)
        {
            // Runs on the serial port's worker thread. Only the text is read here; appending and
            // parsing are sent to the UI thread with BeginInvoke, so that scanline and the
            // controls are touched only there.
            string received = (sender as System.IO.Ports.SerialPort).ReadExisting();
            this.BeginInvoke(new Action(() => { scanline += received; MyDataReceivedCOM(sender, EventArgs.Empty); }));
        }

        /// <summary>
        /// Simpler variant of MyDataReceivedCOM: every non-empty part, including text after the
        /// last CR, goes to ComRec and the buffer is cleared, then RecheckTimer is always armed.
        /// </summary>
        public void MyDataReceivedCOM_Test(object sender, System.EventArgs e)
        {
            SendTimer.Enabled = false;
            tokenSource.Cancel();

            TagString = scanline;
            if (cbCheckEndCR.Checked)
            {
                foreach (string s in scanline.Split('\r'))
                {
                    if (!string.IsNullOrEmpty(s))
                    {
                        ComRec(s);
                        scanline = "";
                    }
                }
                RecheckTimer.Enabled = true;
            }
            else
            {
                scanline = "";
                InfoAddEx(TagString, InfoCommand);
            }
        }


        /// <summary>
        /// Parses what the port has buffered. "A\rB\r" splits into three parts, so both lines go to
        /// ComRec and the buffer is cleared; of "A\rB\rC" the part "C" after the last CR stays.
        /// "A\r" or "A\rB" split into two parts, so only "A" is taken and anything after the
        /// first CR stays in scanline for the next call.
        /// </summary>
        public void MyDataReceivedCOM(object sender, System.EventArgs e)
        {
            // Any arriving data stops SendTimer and cancels tokenSource, ending whatever is
            // waiting on that token.
            SendTimer.Enabled = false;
            tokenSource.Cancel();
            // TagString first holds the whole raw buffer; ComRec later replaces it with each
            // single line.
            TagString = scanline;

            if (cbCheckEndCR.Checked)
            {
                string[] s = scanline.Split('\r');
                if (s.Length > 2)
                {
                    scanline = s[s.Length - 1];
                    for (int u = 0; u < s.Length - 1; u++)
                    {
                        if (s[u] != "")
                        {
                            ComRec(s[u]);
                        }
                    }
                }
                else
                {
                    // Runs at most once: only the first CR-terminated line is taken per call. If
                    // no CR has arrived yet, nothing is dispatched and RecheckTimer is armed to look
                    // at the buffer again.
                    for (int i = 0; i < 1; i++)
                    {
                        int N = scanline.IndexOf('\r');
                        if (N < 0)
                            break;
                        string packet = scanline.Substring(0, N);
                        scanline = scanline.Remove(0, N + 1);
                        if (!string.IsNullOrEmpty(packet))
                        {
                            ComRec(packet);
                            // Returning here leaves RecheckTimer off, so a fragment left after this
                            // line waits for the next DataReceived event.
                            return;
                        }
                    }

                    RecheckTimer.Enabled = true;
                }

            }
            else
            {
                scanline = "";
                // With cbCheckEndCR off, each chunk is logged as one entry and never reaches
                // ComRec, so none of its reply handling runs.
                InfoAddEx(TagString, InfoCommand);
            }
        }

        /// <summary>
        /// Flushes the buffer once it holds at least one CR: every non-empty part, including a
        /// trailing fragment with no CR, goes to ComRec and scanline is cleared. "A\rB" sends both
        /// "A" and "B"; text with no CR stays in scanline.
        /// </summary>
        public void CheckReceiveDataExtra()
        {
            string[] s = scanline.Split('\r');
            if (s.Length > 1)
            {
                for (int u = 0; u < s.Length; u++)
                {
                    if (s[u] != "")
                    {
                        ComRec(s[u]);
                        scanline = "";
                    }
                }
            }

            if (!string.IsNullOrEmpty(scanline))
            {


            }
        }

        /// <summary>
        /// Handles one reply line. The checks run in order and most end with return, so a line is
        /// handled by the first matching rule. The finally block plays the sound on every path,
        /// including early returns, whenever IsSound is still true.
        /// </summary>
        private void ComRec(string RecBuff)
        {
            try
            {
                // IsNoCheck skips exactly one line without logging it; it is set after a "[SNR]"
                // reply when IsSonder makes this method send "td" by itself.
                if (IsNoCheck)
                {
                    IsNoCheck = false;
                    return;
                }

                TagString = RecBuff;
                InfoAddEx(TagString, InfoCommand);

                // InfoCommand 2 means the configuration panel is open: only the "[Cxx]:" replies
                // to the last "cr" query are read, and the text after the first ':' is passed on;
                // no other rule below runs.
                if (InfoCommand == 2)
                {
                    if (MultiPenCommand == "cr 08")  // Reader
                    {
                        if (RecBuff.Contains("[C08]:"))
                        {
                            string s = RecBuff.Substring(RecBuff.IndexOf(":") + 1);
                            SetReaderBits(s);
                        }

                    }

                    if (MultiPenCommand == "cr 09")  // Reader
                    {
                        if (RecBuff.Contains("[C09]:"))
                        {
                            string s = RecBuff.Substring(RecBuff.IndexOf(":") + 1);
                            SetReaderCheckBits(s);
                        }

                    }

                    if (MultiPenCommand == "cr 03")  // Display
                    {
                        if (RecBuff.Contains("[C03]:"))
                        {
                            string s = RecBuff.Substring(RecBuff.IndexOf(":") + 1);
                            SetDisplayCheckBits(s);
                        }

                    }
                    return;
                }



                // Checked before the general "[ERR]" rule so that a no-error reply gets its own
                // message and keeps the sound on.
                if (RecBuff.Contains("[ERR]:000"))
                {
                    InfoAddEx("- NO ERROR - ", InfoCommand);
                    return;
                }

                if ((RecBuff.Contains("[ERR]")))
                {
                    IsSound = false;
                    return;
                }

                if ((RecBuff.Contains("NO TAG")))
                {
                    IsSound = false;
                    return;
                }

                if ((RecBuff.Contains("[SNR]")))  // Info
                {
                    VersionNr = TagString;
                    lbVersion.Text = VersionNr;

                    if (IsSonder)
                    {
                        SerialPort1.Write("td\r");
                        IsNoCheck = true;
                    }

                    return;
                }


                if ((RecBuff.Contains("[MEM]")))  // Info
                {

                    // Reads two hex counts from a memory reply: the text between "(" and "of", and
                    // between "of" and the first lower-case 'b'. For "[MEM] (0A of 64 bytes)" this
                    // gives 10 and 100 and logs "Count of Tags: 10 of 100".
                    int StartC = RecBuff.IndexOf("(");
                    int StartE = RecBuff.IndexOf("of");
                    int StartD = RecBuff.IndexOf("b");

                    if (StartC >= 0 && StartE >= 0 && StartD >= 0)
                    {
                        string M1 = RecBuff.Substring(StartC + 1, StartE - StartC - 1).Trim();
                        string M2 = RecBuff.Substring(StartE + 2, StartD - StartE - 2).Trim();

                        int d1 = Convert.ToInt32(M1, 16);
                        int d2 = Convert.ToInt32(M2, 16);

                        InfoAddEx("Count of Tags: " + d1.ToString() + " of " + d2.ToString(), InfoCommand);

                    }

                    return;
                }

                // After the first step of an NFC read, a reply that is not a "no tag" error is
                // stored as the tag ID and marks myNFCTag as started; this rule returns, so the
                // lines after it are skipped.
                if (MultiPenCommand == "nfc1") //Get First from NFC
                {
                    if (myNFCTag != null)
                    {
                        IsSound = false;
                        if (!string.IsNullOrEmpty(TagString))
                        {
                            if (!TagString.Contains("[ERR]: NO TAG"))
                            {
                                myNFCTag.Start = true;
                                myNFCTag.TagID = TagString;
                                return;
                            }
                        }
                    }
                }

                // While a read is started, each line is handed to myNFCTag; the first line that
                // holds a '.' marks the end and turns the sound back on for this final line.
                if (MultiPenCommand == "nfc2") //Read NFC
                {
                    IsSound = false;
                    if (myNFCTag != null)
                    {
                        if (myNFCTag.Start)
                        {
                            myNFCTag.ReceiveStr = RecBuff;
                            if (RecBuff.Contains("."))
                            {
                                myNFCTag.End = true;
                                IsSound = true;
                            }
                        }
                    }
                }

                // The same as the read rule, but the final line also sets WriteStart.
                if (MultiPenCommand == "nfc3") //Write NFC
                {
                    IsSound = false;
                    if (myNFCTag != null)
                    {
                        if (myNFCTag.Start)
                        {
                            myNFCTag.ReceiveStr = RecBuff;
                            if (RecBuff.Contains("."))
                            {
                                myNFCTag.WriteStart = true;
                                myNFCTag.End = true;
                                IsSound = true;
                            }
                        }
                    }
                }

                // For replies with at least three '-'-separated fields, the third field is passed
                // to GetTypName and shown; "A-B-C" uses "C". Memory dumps ("md") are left out.
                if (cbShowExtra.Checked)
                {
                    if (MultiPenCommand != "md")
                    {
                        string[] split = RecBuff.Split('-');
                        if (split.Length > 2)
                        {
                            InfoAddExSame("Tag-Typ:" + GetTypName(split[2]), InfoCommand);
                        }
                    }
                }

            }
            finally
            {
                if (IsSound)
                {
                    PlayAudio();
                }
            }

        }

        /// <summary>
        /// True only when the reply has at least three '-'-separated fields and the third is
        /// exactly "42": "a-b-42" gives true, "a-b" and "a-b-42x" give false.
        /// </summary>
        private bool IsNFCTag(string value)
        {
            string[] split = value.Split('-');
            if (split.Length > 2)
            {
                return (split[2] == "42");
            }
            else
            {
                return false;
            }
        }

        internal void PlayAudio()
        {
            if (cbSound.Checked)
            {
                try
                {
                    // SND_ASYNC makes PlaySound return at once while the sound plays, so parsing
                    // is not held up; an exception is logged instead of being thrown.
                    PlaySound(AppDir + "\\Laser.wav", IntPtr.Zero, PlaySoundFlags.SND_ASYNC);
                }
                catch (System.Exception ex)
                {
                    InfoAddEx(ex.Message, InfoCommand);
                }
            }
        }

        /// <summary>
        /// One-shot: sends the data stored by myNFCWriteData as one "tw" command per 8-character
        /// block, numbering from NFCWriteBlock. With block "4" and data "0102030405" the data is
        /// padded to "0102030405000000" and sent as "tw 04 01 01020304" and "tw 05 01 05000000".
        /// </summary>
        private void NFCWriteTimer_Tick(object sender, EventArgs e)
        {
            NFCWriteTimer.Enabled = false;

            string buff = string.Empty;
            bool bb = false;
            int u = 0;
            int dispLen = 0;
            // NFCWriteBlock is read as a decimal number, and the block numbers sent are written in
            // decimal with at least two digits ("D2"), not in hex.
            int BNr = Convert.ToInt32(NFCWriteBlock);

            if (NFCWriteHex.Length % 8 != 0)
            {
                NFCWriteHex = GetFillUp(NFCWriteHex);
            }

            if (NFCWriteHex.Length % 8 == 0)
            {
                dispLen = NFCWriteHex.Length / 8;
                for (int z = 1; z <= dispLen; z++)
                {
                    buff = NFCWriteHex.Substring(u, 8);
                    u += 8;
                    InfoAdd1("tw " + (BNr + z - 1).ToString("D2") + " 01 " + buff);

                    bb = SendFString_COM("tw " + (BNr + z - 1).ToString("D2") + " 01 " + buff, true, 100, true);
                    if (bb)
                    {
                        InfoAdd1("=OK");
                    }

                }
            }

        }

        private void button1_Click(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// One-shot: if text is still waiting in scanline, it is flushed with CheckReceiveDataExtra
        /// and the number of such flushes is shown in txtRecheckCount.
        /// </summary>
        private void RecheckTimer_Tick(object sender, EventArgs e)
        {
            RecheckTimer.Enabled = false;
            if (!string.IsNullOrEmpty(scanline))
            {
                CheckReceiveDataExtra();
                RecheckCount++;
                txtRecheckCount.Text = RecheckCount.ToString();
            }
        }

        private void groupPanel1_Click(object sender, EventArgs e)
        {

        }

        private void panelEx2_Click(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Lists Bluetooth serial ports in the combo box and then builds MyComText from all COM
        /// names, adding "'SPP'" to each name whose port is also among the Bluetooth entries.
        /// </summary>
        private void FillComportComboBoxBluetooth()
        {
            string[] comlist = GetBluetoothPort();
            // DataSource is cleared first because WinForms does not allow Items to be changed
            // while a data source is bound.
            cbComportBox.DataSource = null;
            if (comlist.Length == 0)
            {
                cbComportBox.Items.Clear();
                cbComportBox.Items.Add("ERROR: No COM ports exist");
            }
            else
            {
                cbComportBox.DataSource = comlist;
            }

            List<string> comNames = GetComNamesWithCheck();

            MyComText = string.Empty;
            for (int u = 0; u <= comNames.Count - 1; u++)
            {
                // CheckSPP compares against the items just put into cbComportBox, so it has to run
                // after the combo box is filled.
                bool b = CheckSPP(comNames[u].Trim());
                if (b)
                {
                    MyComText += comNames[u] + "'SPP'\r";
                }
                else
                {
                    MyComText += comNames[u] + "\r";
                }
            }

        }

        /// <summary>
        /// Fills the combo box with every COM name from GetComNamesWithCheck and keeps the same
        /// names joined by CR in MyComText.
        /// </summary>
        private void FillComportComboBoxUSB()
        {
            cbComportBox.DataSource = null;
            List<string> comNames = GetComNamesWithCheck();

            MyComText = string.Join("\r", comNames);

            if (comNames.Count == 0)
            {
                cbComportBox.Items.Clear();
                cbComportBox.Items.Add("ERROR: No COM ports exist");
            }
            else
            {
                cbComportBox.DataSource = comNames.ToArray();
            }

        }

        /// <summary>
        /// Takes the part of value before the first '|' and returns true if GetPortValue of any
        /// combo box item equals it. A value without '|' always gives false.
        /// </summary>
        private bool CheckSPP(string value)
        {
            bool b = false;
            string Name = string.Empty;
            int pos = -1;
            pos = value.IndexOf("|");
            if (pos >= 0)
            {
                Name = value.Substring(0, pos).Trim();
                for (int i = 0; i <= cbComportBox.Items.Count - 1; i++)
                {
                    b = (GetPortValue(cbComportBox.Items[i].ToString().Trim()) == Name);
                    if (b)
                    {
                        break;
                    }
                }
            }
            return b;
        }


        /// <summary>
        /// Uses WMI to list Plug and Play devices of one fixed device class. For each one, the
        /// DeviceID is split on '&amp;' and the fifth field, up to its first '_', is read as a hex
        /// device address; the COM port is taken from the device name with the regex "COM\d+". Only
        /// devices with a non-zero address and a name in the registry are returned, as "COMn|name
        /// 'RNI-SPP' ".
        /// </summary>
        public static string[] GetBluetoothPort()
        {
            System.Text.RegularExpressions.Regex reg = new System.Text.RegularExpressions.Regex("(COM\\d+)");
            List<string> ports = new List<string>();

            ManagementObjectSearcher searcher = new ManagementObjectSearcher("SELECT * FROM Win32_PnPEntity");

            foreach (ManagementObject device in searcher.Get())
            {
                string deviceName = device["Name"] as string;
                string deviceGUID = device["ClassGuid"] as string;
                string deviceId = device["DeviceID"] as string;

                if (deviceGUID != null && deviceId != null)
                {
                    if (string.Equals(deviceGUID, "{4d36e978-e325-11ce-bfc1-08002be10318}", StringComparison.InvariantCulture))
                    {
                        string[] idFields = deviceId.Split('&');

                        if (idFields.Length >= 5)
                        {
                            string[] addressFields = idFields[4].Split('_');
                            string btAddressString = addressFields[0];

                            System.Text.RegularExpressions.Match comPort = reg.Match(deviceName);
                            string portName = "";
                            // If the name holds no "COMn", portName stays empty and the entry
                            // begins with "|".
                            if (comPort.Success)
                            {
                                portName = comPort.Groups[1].ToString();
                            }


                            if (Convert.ToUInt64(btAddressString, 16) != 0)
                            {
                                string sName = GetBluetoothRegistryName(btAddressString);
                                if (!string.IsNullOrEmpty(sName))
                                    ports.Add(portName + "|" + sName + " 'RNI-SPP' ");
                            }
                        }
                    }
                }
            }
            return ports.ToArray();
        }

        /// <summary>
        /// Reads the device's name from the Bluetooth device key under HKEY_LOCAL_MACHINE. The
        /// value is stored as bytes, so it is decoded as ASCII and trailing NUL characters are
        /// removed. A missing key, or a value that is not a byte array, gives "".
        /// </summary>
        private static string GetBluetoothRegistryName(string address)
        {
            string name = "";
            string sBTPath = @"SYSTEM\CurrentControlSet\Services\BTHPORT\Parameters\Devices";
            string sDevice = string.Format(@"{0}\{1}", sBTPath, address);

            using (RegistryKey key = Registry.LocalMachine.OpenSubKey(sDevice))
            {
                if (key != null)
                {
                    object regNameRaw = key.GetValue("Name");
                    byte[] regName = regNameRaw as byte[];
                    if (regName != null)
                    {
                        name = System.Text.Encoding.ASCII.GetString(regName);
                        name = name.TrimEnd((char)0);
                    }
                }
            }

            return name;
        }

        private void cbComportBox_SelectedIndexChanged(object sender, EventArgs e)
        {

        }

        private void cbConfigCommand_SelectedIndexChanged(object sender, EventArgs e)
        {

        }

        private void cbConfigName_SelectedIndexChanged(object sender, EventArgs e)
        {

        }

        private void ConfigButton(bool active)
        {
            btReadTransponder.Enabled = active;
            btReadNFC.Enabled = active;
            btWriteNFC.Enabled = active;
            btLastTransponder.Enabled = active;
            btMemoryErase.Enabled = active;
            btMemoryRead.Enabled = active;
            btMemoryStatus.Enabled = active;
            btSoftwareversion.Enabled = active;
            btSetDate.Enabled = active;
            btSetTime.Enabled = active;
        }

        /// <summary>
        /// Switches between the configuration and information panels; the information panel is
        /// always set to the opposite of the configuration panel. The reader buttons are disabled,
        /// and InfoCommand 2 makes ComRec read replies as configuration values while the panel is
        /// open.
        /// </summary>
        private void btSetConfiguration_Click(object sender, EventArgs e)
        {
            gPanelConfiguration.Visible = !gPanelConfiguration.Visible;
            gPanelInformation.Visible = !gPanelConfiguration.Visible;
            ConfigButton(false);
            if (gPanelConfiguration.Visible)
            {
                InfoCommand = 2;
            }
            else
            {
                InfoCommand = 1;
                EnableButton(SerialPort1.IsOpen);
            }
        }

        /// <summary>
        /// Makes the same switch as btSetConfiguration_Click but enables the reader buttons again.
        /// </summary>
        private void btCloseConfig_Click(object sender, EventArgs e)
        {
            gPanelConfiguration.Visible = !gPanelConfiguration.Visible;
            gPanelInformation.Visible = !gPanelConfiguration.Visible;
            ConfigButton(true);
            if (gPanelConfiguration.Visible)
            {
                InfoCommand = 2;
            }
            else
            {
                InfoCommand = 1;
                EnableButton(SerialPort1.IsOpen);
            }
        }

        private void cbEcho_Click(object sender, EventArgs e)
        {
            if (cbEcho.Checked)
            {
                btEcho.Text = "Set Echo On";
            }
            else
            {
                btEcho.Text = "Set Echo Off";
            }
        }

        /// <summary>
        /// Binary text padded on the left to at least OutputLength digits and never cut: (5, 4)
        /// gives "0101", (18, 4) gives "10010".
        /// </summary>
        public string IntToBin(int Input, int OutputLength)
        {
            return Convert.ToString(Input, 2).PadLeft(OutputLength, '0');
        }

        /// <summary>
        /// Rejects null and any length that is not a multiple of 4, then reads the text as base 2:
        /// "0101" gives 5.
        /// </summary>
        public int BinToInt(string bin)
        {
            if (bin == null)
                throw new ArgumentNullException(bin);
            if (bin.Length % 4 != 0)
                throw new ArgumentException("The length must be a multiple of 8", bin);

            return Convert.ToInt32(bin, 2);
        }

        public string IntToHex(int Input)
        {
            // Uppercase hex with at least two digits: 5 gives "05", 300 gives "12C".
            return Input.ToString("X2");
        }

        /// <summary>
        /// Returns 0 for any text that cannot be read as hex, so a malformed reply clears all
        /// display checkboxes in SetDisplayCheckBits.
        /// </summary>
        public int HexToInt(string Input)
        {
            try
            {
                return Convert.ToInt32(Input, 16);
            }
            catch (Exception ex)
            {
                return 0;
            }
        }

        /// <summary>
        /// Packs the four display checkboxes into one hex digit string, cbDisplay as the lowest bit
        /// and cbDisplayHex as the highest. With cbDisplay and cbFont checked the bits are "0011",
        /// giving "03", which btDisplay_Click sends as "cw 03,03". It also refreshes the button and
        /// group captions from the checkboxes' Tags.
        /// </summary>
        private string CheckDisplayBits()
        {
            string b1 = (cbDisplay.Checked ? 1 : 0).ToString();
            string b2 = (cbFont.Checked ? 1 : 0).ToString();
            string b3 = (cbDisplayOffReading.Checked ? 1 : 0).ToString();
            string b4 = (cbDisplayHex.Checked ? 1 : 0).ToString();
            string BinString = b4 + b3 + b2 + b1;
            string result = IntToHex(BinToInt(BinString));

            btDisplay.Text = "Set Display " + cbDisplay.Tag + " " + cbFont.Tag + " " + cbDisplayOffReading.Tag;
            exBarGroupDisplay.Text = "Display[" + result + "]";
            return result;

        }

        private void SetDisplayCheckBits(string value)
        {
            // HexToInt gives 0 for unreadable text, and IntToBin pads to four digits, so cc always
            // has at least four characters.
            int i = HexToInt(value);
            string bin = IntToBin(i, 4);
            char[] cc = bin.ToCharArray();

            // The reverse of CheckDisplayBits, read from the right: cbDisplay is the lowest bit, so
            // "05" gives "0101", which checks cbDisplay and cbDisplayOffReading. Only the last four
            // characters are used, so "1F" is read as "1111".
            cbDisplay.Checked = cc[cc.Length - 1] == '1';
            cbFont.Checked = cc[cc.Length - 2] == '1';
            cbDisplayOffReading.Checked = cc[cc.Length - 3] == '1';
            cbDisplayHex.Checked = cc[cc.Length - 4] == '1';
            exBarGroupDisplay.Text = "Display[" + value + "]";
        }

        /// <summary>
        /// The Tag set here ("LEFT" or "RIGHT") is used by CheckDisplayBits to build the btDisplay
        /// caption, so it has to be set before that call; the font and reading-display handlers
        /// below work the same way.
        /// </summary>
        private void cbDisplay_Click(object sender, EventArgs e)
        {
            if (cbDisplay.Checked)
            {
                cbDisplay.Text = "Set Display LEFT";
                cbDisplay.Tag = "LEFT";
            }
            else
            {
                cbDisplay.Text = "Set Display RIGHT";
                cbDisplay.Tag = "RIGHT";
            }

            CheckDisplayBits();

        }

        private void cbFont_Click(object sender, EventArgs e)
        {
            if (cbFont.Checked)
            {
                cbFont.Text = "Set Font BIG";
                cbFont.Tag = "BIG";
            }
            else
            {
                cbFont.Text = "Set Font SMALL";
                cbFont.Tag = "SMALL";
            }
            CheckDisplayBits();
        }

        private void cbDisplayOffReading_Click(object sender, EventArgs e)
        {
            if (cbDisplayOffReading.Checked)
            {
                cbDisplayOffReading.Text = "Reading Display ON";
                cbDisplayOffReading.Tag = "ON";
            }
            else
            {
                cbDisplayOffReading.Text = "Reading Display OFF";
                cbDisplayOffReading.Tag = "OFF";
            }
            CheckDisplayBits();
        }

        /// <summary>
        /// Switches echo on or off with "cw 0E,01" or "cw 0E,00". b starts false, so if
        /// SendFString_COM throws, "ERROR" is logged and the button re-enabled before the exception
        /// leaves.
        /// </summary>
        private void btEcho_Click(object sender, EventArgs e)
        {
            bool b = false;
            InfoCommand = 2;
            InfoAddEx(btEcho.Text, InfoCommand);
            InfoAddEx("Wait...", 2);
            try
            {
                btEcho.Enabled = false;
                if (cbEcho.Checked)
                {
                    InfoAdd2("> cw 0E,01");
                    b = SendFString_COM("cw 0E,01", true, 100, true);
                }
                else
                {
                    InfoAdd2("> cw 0E,00");
                    b = SendFString_COM("cw 0E,00", true, 100, true);
                }
            }
            finally
            {
                if (b)
                {
                    InfoAddEx(btEcho.Text + " = OK", InfoCommand);
                }
                else
                {
                    InfoAddEx("ERROR", 2);
                }
                btEcho.Enabled = true;
            }
        }

        /// <summary>
        /// Sends the display code from CheckDisplayBits as "cw 03,&lt;hex&gt;" and logs OK or ERROR
        /// from the send result, in the same way as btEcho_Click.
        /// </summary>
        private void btDisplay_Click(object sender, EventArgs e)
        {
            bool b = false;
            string dispCmd = CheckDisplayBits();
            InfoCommand = 2;
            InfoAddEx(btDisplay.Text, InfoCommand);
            InfoAddEx("Wait...", 2);
            try
            {
                btDisplay.Enabled = false;
                InfoAdd2("> cw 03," + dispCmd);
                b = SendFString_COM("cw 03," + dispCmd, false, 0, true);
            }
            finally
            {
                if (b)
                {
                    InfoAddEx(btDisplay.Text + " = OK", InfoCommand);
                }
                else
                {
                    InfoAddEx("ERROR", 2);
                }
                btDisplay.Enabled = true;
            }
        }

        private void btAutoPowerOff_Click(object sender, EventArgs e)
        {
            bool b = false;
            // The text box content goes into the command as typed, without any check.
            string Value = txtAutoPowerOff.Text;
            InfoCommand = 2;
            InfoAddEx(btAutoPowerOff.Text, InfoCommand);
            InfoAddEx("Wait...", 2);
            try
            {
                btAutoPowerOff.Enabled = false;
                InfoAdd2("> cw 04," + Value);
                b = SendFString_COM("cw 04," + Value, true, 100, true);
            }
            finally
            {
                if (b)
                {
                    InfoAddEx(btAutoPowerOff.Text + " = OK", InfoCommand);
                }
                else
                {
                    InfoAddEx("ERROR", 2);
                }
                btAutoPowerOff.Enabled = true;
            }
        }

        private bool SetBluetoothName(string BTName)
        {
            bool bb = false;
            // InfoCommand 2 makes ComRec store each reply line in TagString and return, which is
            // where the checks below read the reply.
            InfoCommand = 2;
            InfoAdd2("> $$$");
            bb = SendFString_COM("$$$", false, 0, false);
            // Each step runs only if the previous reply held its expected word: CMD, then AOK
            // twice. The result is that of the last step tried.
            if (bb && TagString.Contains("CMD"))
            {
                InfoAdd2("> s-," + BTName);
                bb = SendFString_COM("s-," + BTName, false, 0, true);
                if (bb && TagString.Contains("AOK"))
                {
                    InfoAdd2("> sy,0001");
                    bb = SendFString_COM("sy,0001", false, 0, true);
                    if (bb && TagString.Contains("AOK"))
                    {
                        InfoAdd2("> ---");
                        bb = SendFString_COM("---", false, 0, true);
                    }
                }
            }
            return bb;
        }

        /// <summary>
        /// Runs SetBluetoothName with the text box value and logs OK only if every step of the
        /// exchange succeeded.
        /// </summary>
        private void btBluetoothName_Click(object sender, EventArgs e)
        {
            InfoCommand = 2;
            InfoAddEx(btBluetoothName.Text + txtBluetoothName.Text, InfoCommand);
            InfoAddEx("Wait...", 2);
            if (SetBluetoothName(txtBluetoothName.Text))
            {
                InfoAddEx(btBluetoothName.Text + " = OK", InfoCommand);
            }
            else
            {
                InfoAddEx("ERROR", InfoCommand);
            }

        }



    }
}
