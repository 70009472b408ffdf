/*
 * Handles the main form's configuration controls. Each click handler logs to the info list through
 * InfoAddEx or InfoAdd2 and sends short text commands to the device through SendFString_COM, such
 * as "cw" writes and "cr" reads. The handlers share InfoCommand and MultiPenCommand, which are set
 * before a send. Reader choices are held as a two-digit code: CheckReaderBits builds it from three
 * checkboxes, and SetReaderCheckBits and SetReaderBits map it back onto them. Most send handlers
 * disable their button during the send, re-enable it in a finally block, and report OK or ERROR
 * from the send's result.
 */
using DevComponents.DotNetBar;
using System;
using System.IO.Ports;
using System.Linq;
using System.Linq.Expressions;
using System.Management;
using System.Media;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace TorviTec
{
    public partial class frmMain : Form
    {
        /// <summary>
        /// Sends each ';'-separated part of the command box in order, so "cr 08;cr 09" sends two
        /// commands. Empty text still sends one empty command. In continuous mode the whole list is
        /// repeated every 100 ms until the box is unchecked. SetCursor(1) is skipped in that mode,
        /// but SetCursor(0) always runs at the end.
        /// </summary>
        private void btLowLevelCommand_Click(object sender, EventArgs e)
        {
            string Sendtext = txtCommand.Text;
            try
            {
                do
                {
                    if (!cbContiLowLevel.Checked)
                        SetCursor(1);

                    // InfoCommand is set to 2 on every pass and then passed to InfoAddEx as its
                    // level for each logged command.
                    InfoCommand = 2;

                    // Split keeps empty entries, so "cr 08;" sends "cr 08" and then an empty
                    // command.
                    string[] commands = Sendtext.Split(';');

                    foreach (string item in commands)
                    {

                        // MultiPenCommand holds the command now being sent and is updated before
                        // each send.
                        MultiPenCommand = item;
                        InfoAddEx("> " + MultiPenCommand, InfoCommand);

                        // cbEnter.Checked is read on each send and passed through as the last
                        // argument.
                        SendFString_COM(MultiPenCommand, false, 0, cbEnter.Checked);
                    }

                    // The other continuous checkbox is cleared on every pass, so only the
                    // low-level repetition keeps running.
                    cbConti.Checked = false;
                    // The pause happens only between repetitions. A single run returns without
                    // waiting.
                    if (cbContiLowLevel.Checked)
                        Delay(100);
                }
                while (cbContiLowLevel.Checked);
            }
            finally
            {
                SetCursor(0);
            }
        }

        private void txtCommand_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (e.KeyChar == '\r')
            {
                // Pressing Enter in the command box sends the same way as the button. The null
                // sender and args are never read by that handler.
                btLowLevelCommand_Click(null, null);
            }
        }

        private void btPortSettings_Click(object sender, EventArgs e)
        {
            // The dialog is pre-filled from SerialPort1, and the settings are copied back only on
            // OK, so Cancel leaves SerialPort1 unchanged. The using block disposes the dialog in
            // either case.
            using (var f = new frmConfig(this))
            {
                f.SetComportSetting(SerialPort1);
                if (f.ShowDialog() == DialogResult.OK)
                {
                    f.GetComportSettings(ref SerialPort1);
                }
            }
        }

        private void cbConnection_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Index 1 refills the port list for USB and index 0 refills it for Bluetooth. Any
            // other index leaves the list as it is, but SetPortValue still runs with
            // spComportValue.
            if (cbConnection.SelectedIndex == 1)
            {
                FillComportComboBoxUSB();
            }
            else if (cbConnection.SelectedIndex == 0)
            {
                FillComportComboBoxBluetooth();
            }
            SetPortValue(spComportValue);
        }

        /// <summary>
        /// Each of these seven helpers logs and sends one "cw &lt;Block&gt;,&lt;code&gt;" write,
        /// with the code shown in its own comment. Each returns SendFString_COM's result so callers
        /// can chain them with &amp;&amp;; for example, SendUID("35") sends "cw 35,80".
        /// </summary>
        private bool SendUID(string Block)
        {   // 80
            InfoAdd2("> cw " + Block + ",80");
            return SendFString_COM("cw " + Block + ",80", true, 100, true);
        }

        private bool SendTime(string Block)
        {   // 82
            InfoAdd2("> cw " + Block + ",82");
            return SendFString_COM("cw " + Block + ",82", true, 100, true);
        }

        private bool SendDate(string Block)
        {   // 83
            InfoAdd2("> cw " + Block + ",83");
            return SendFString_COM("cw " + Block + ",83", true, 100, true);
        }

        private bool SendTyp(string Block)
        {   // 81
            InfoAdd2("> cw " + Block + ",81");
            return SendFString_COM("cw " + Block + ",81", true, 100, true);
        }

        private bool SendStrich(string Block)
        {   // 2D
            InfoAdd2("> cw " + Block + ",2D");
            return SendFString_COM("cw " + Block + ",2D", true, 100, true);
        }
        private bool SendENTER(string Block)
        {   // 0D
            InfoAdd2("> cw " + Block + ",0D");
            return SendFString_COM("cw " + Block + ",0D", true, 100, true);
        }
        private bool SendEnde(string Block)
        {   // 00
            InfoAdd2("> cw " + Block + ",00");
            return SendFString_COM("cw " + Block + ",00", true, 100, true);
        }

        private void btSetTagInfo_Click(object sender, EventArgs e)
        {
            InfoCommand = 2;

            InfoAddEx(btSetTagInfo.Text, InfoCommand);

            try
            {
                btSetTagInfo.Enabled = false;
                InfoAddEx("Wait...", 2);

                #region All false
                // The eight regions cover every combination of cbDate, cbTime and cbType, so
                // exactly one branch runs per click. When all three are clear, only the UID, ENTER
                // and Ende codes are written, to blocks 31 to 33.
                if (!cbDate.Checked && !cbTime.Checked && !cbType.Checked)
                {
                    // && short-circuits, so the first write that returns false stops the chain,
                    // leaves later blocks unwritten and leads to ERROR.
                    if (SendUID("31") && SendENTER("32") && SendEnde("33"))
                    {
                        InfoAddEx(btSetTagInfo.Text + " = OK", InfoCommand);
                    }
                    else
                    {
                        InfoAddEx("ERROR", 2);
                    }
                }
                #endregion

                #region All true
                if (cbDate.Checked && cbTime.Checked && cbType.Checked)
                {
                    // With all three fields the layout is the longest and fills blocks 31 to 39.
                    if (SendDate("31") && SendStrich("32") && SendTime("33") && SendStrich("34") &&
                        SendTyp("35") && SendStrich("36") && SendUID("37") && SendENTER("38") && SendEnde("39"))
                    {
                        InfoAddEx(btSetTagInfo.Text + " OK", InfoCommand);
                    }
                    else
                    {
                        InfoAddEx("ERROR", 2);
                    }
                }
                #endregion

                #region Time, Typ
                if (!cbDate.Checked && cbTime.Checked && cbType.Checked)
                {
                    if (SendTime("31") && SendStrich("32") && SendTyp("33") && SendStrich("34") &&
                        SendUID("35") && SendENTER("36") && SendEnde("37"))
                    {
                        InfoAddEx(btSetTagInfo.Text + " = OK", InfoCommand);
                    }
                    else
                    {
                        InfoAddEx("ERROR", 2);
                    }
                }
                #endregion

                #region UID, Typ Date
                if (cbDate.Checked && !cbTime.Checked && cbType.Checked)
                {
                    // Fields go into consecutive blocks from 31 with a SendStrich write between
                    // them: Date 31, Strich 32, Typ 33, Strich 34, UID 35, ENTER 36, Ende 37.
                    if (SendDate("31") && SendStrich("32") && SendTyp("33") && SendStrich("34") &&
                        SendUID("35") && SendENTER("36") && SendEnde("37"))
                    {
                        InfoAddEx(btSetTagInfo.Text + " = OK", InfoCommand);
                    }
                    else
                    {
                        InfoAddEx("ERROR", 2);
                    }
                }
                #endregion

                #region UID, Date, Time
                if (cbDate.Checked && cbTime.Checked && !cbType.Checked)
                {
                    if (SendDate("31") && SendStrich("32") && SendTime("33") && SendStrich("34") &&
                       SendUID("35") && SendENTER("36") && SendEnde("37"))
                    {
                        InfoAddEx(btSetTagInfo.Text + " = OK", InfoCommand);
                    }
                    else
                    {
                        InfoAddEx("ERROR", 2);
                    }
                }
                #endregion

                #region UID, Typ
                if (!cbDate.Checked && !cbTime.Checked && cbType.Checked)
                {
                    if (SendTyp("31") && SendStrich("32") && SendUID("33") && SendENTER("34") && SendEnde("35"))
                    {
                        InfoAddEx(btSetTagInfo.Text + " = OK", InfoCommand);
                    }
                    else
                    {
                        InfoAddEx("ERROR", 2);
                    }
                }
                #endregion

                #region UID, Date
                if (cbDate.Checked && !cbTime.Checked && !cbType.Checked)
                {
                    if (SendDate("31") && SendStrich("32") && SendUID("33") && SendENTER("34") && SendEnde("35"))
                    {
                        InfoAddEx(btSetTagInfo.Text + " = OK", InfoCommand);
                    }
                    else
                    {
                        InfoAddEx("ERROR", 2);
                    }
                }
                #endregion

                #region UID, Time
                if (!cbDate.Checked && cbTime.Checked && !cbType.Checked)
                {
                    if (SendTime("31") && SendStrich("32") && SendUID("33") && SendENTER("34") && SendEnde("35"))
                    {
                        InfoAddEx(btSetTagInfo.Text + " = OK", InfoCommand);
                    }
                    else
                    {
                        InfoAddEx("ERROR", 2);
                    }
                }
                #endregion
            }
            finally
            {
                // The button is re-enabled even if a send throws.
                btSetTagInfo.Enabled = true;
            }
        }

        private void cbUID_Click(object sender, EventArgs e)
        {
            // Any click that unchecks the box is reverted, so cbUID stays checked, and every
            // branch of btSetTagInfo_Click writes the UID anyway.
            if (!cbUID.Checked)
            {
                cbUID.Checked = true;
            }
        }

        private void toolStripMenuItem1_Click(object sender, EventArgs e)
        {
            // Nothing is copied when no line is selected or its text is empty, because
            // Clipboard.SetText rejects an empty string.
            if (InfoBox.SelectedItem == null || string.IsNullOrEmpty(InfoBox.SelectedItem.ToString()))
                return;

            Clipboard.SetText(InfoBox.SelectedItem.ToString(), TextDataFormat.Text);
        }

        private void buttonItem5_Click(object sender, EventArgs e)
        {
            // Shows a fixed information text in a message box.
            MessageBox.Show("SYRAVO Transponder Technology GmbH\r\nwww.syravo.de\r\n(c)2017 / (24.08.2017 1632)\r\nDRADELOR MultiPen V1.6");
        }

        private void button2_Click(object sender, EventArgs e)
        {
            // Each BlockData item becomes a dictionary key with the value true, and only the keys
            // are used afterwards. Equal items would make ToDictionary throw.
            var aD = myNFCTag.BlockData.ToDictionary(item => item, item => true);

            foreach (var item in aD)
            {
                // Logs each item's Key and Value, followed by the text HexToASCII makes from the
                // Value.
                InfoAddEx(item.Key.Key + " " + item.Key.Value + " "
                    + myNFCTag.HexToASCII(item.Key.Value), 1);
            }
        }

        /// <summary>
        /// Explicit layout overlays four one-byte bools on the four bytes of Composite, so Flag1 is
        /// byte 0 and Flag4 is byte 3 of the int.
        /// </summary>
        [StructLayout(LayoutKind.Explicit)]
        private struct SampleUnion
        {
            [FieldOffset(0)]
            public bool Flag1;

            [FieldOffset(1)]
            public bool Flag2;

            [FieldOffset(2)]
            public bool Flag3;

            [FieldOffset(3)]
            public bool Flag4;

            [FieldOffset(0)]
            public int Composite;
        }

        private void button3_Click(object sender, EventArgs e)
        {
            // new SampleUnion() starts zeroed, so the first three logs print 0. Setting Flag4 puts
            // 1 in byte 3, which on a little-endian machine makes Composite 16777216 (0x01000000).
            SampleUnion u = new SampleUnion();

            u.Flag1 = false;
            InfoAddEx(u.Composite.ToString(), 1);

            u.Flag2 = false;
            InfoAddEx(u.Composite.ToString(), 1);

            u.Flag3 = false;
            InfoAddEx(u.Composite.ToString(), 1);

            u.Flag4 = true;
            InfoAddEx(u.Composite.ToString(), 1);
        }

        /// <summary>
        /// Builds the reader code by adding LF=1, HF=2 and UHF=4 and writing the sum as two digits;
        /// with LF and UHF checked that is 1 + 4 = "05". The eight conditions exclude each other,
        /// so exactly one of them assigns the value.
        /// </summary>
        private string CheckReaderBits()
        {
            string value = "00";

            if ((!cbReaderLF.Checked) && (!cbReaderHF.Checked) && (!cbReaderUHF.Checked))
            {
                value = "00";
            }

            if ((cbReaderLF.Checked) && (!cbReaderHF.Checked) && (!cbReaderUHF.Checked))
            {
                value = "01";
            }

            if ((!cbReaderLF.Checked) && (cbReaderHF.Checked) && (!cbReaderUHF.Checked))
            {
                value = "02";
            }

            if ((cbReaderLF.Checked) && (cbReaderHF.Checked) && (!cbReaderUHF.Checked))
            {
                value = "03";
            }

            if ((!cbReaderLF.Checked) && (!cbReaderHF.Checked) && (cbReaderUHF.Checked))
            {
                value = "04";
            }

            if ((cbReaderLF.Checked) && (!cbReaderHF.Checked) && (cbReaderUHF.Checked))
            {
                value = "05";
            }

            if ((!cbReaderLF.Checked) && (cbReaderHF.Checked) && (cbReaderUHF.Checked))
            {
                value = "06";
            }

            if ((cbReaderLF.Checked) && (cbReaderHF.Checked) && (cbReaderUHF.Checked))
            {
                value = "07";
            }

            // The Tags hold "LF", "HF", "UHF" or "" as set by the checkbox click handlers, and a
            // Tag that is still null adds nothing to the text.
            btActiveReader.Text = "Set Reader " + cbReaderLF.Tag + " " + cbReaderHF.Tag + " " + cbReaderUHF.Tag;
            exBarGroupActiveReader.Text = "Active Reader[" + value + "]";

            return value;
        }

        /// <summary>
        /// Reverses CheckReaderBits by setting the three checkboxes from a code, and marks
        /// btActiveReader checked for every code except "00". Any string outside "00" to "07"
        /// changes nothing.
        /// </summary>
        private void SetReaderCheckBits(string value)
        {
            switch (value)
            {
                case "00":
                    cbReaderLF.Checked = false;
                    cbReaderHF.Checked = false;
                    cbReaderUHF.Checked = false;
                    btActiveReader.Checked = false;
                    break;
                case "01":
                    cbReaderLF.Checked = true;
                    cbReaderHF.Checked = false;
                    cbReaderUHF.Checked = false;
                    btActiveReader.Checked = true;
                    break;
                case "02":
                    cbReaderLF.Checked = false;
                    cbReaderHF.Checked = true;
                    cbReaderUHF.Checked = false;
                    btActiveReader.Checked = true;
                    break;
                case "03":
                    cbReaderLF.Checked = true;
                    cbReaderHF.Checked = true;
                    cbReaderUHF.Checked = false;
                    btActiveReader.Checked = true;
                    break;
                case "04":
                    cbReaderLF.Checked = false;
                    cbReaderHF.Checked = false;
                    cbReaderUHF.Checked = true;
                    btActiveReader.Checked = true;
                    break;
                case "05":
                    cbReaderLF.Checked = true;
                    cbReaderHF.Checked = false;
                    cbReaderUHF.Checked = true;
                    btActiveReader.Checked = true;
                    break;
                case "06":
                    cbReaderLF.Checked = false;
                    cbReaderHF.Checked = true;
                    cbReaderUHF.Checked = true;
                    btActiveReader.Checked = true;
                    break;
                case "07":
                    cbReaderLF.Checked = true;
                    cbReaderHF.Checked = true;
                    cbReaderUHF.Checked = true;
                    btActiveReader.Checked = true;
                    break;
            }
        }

        /// <summary>
        /// Uses the same code mapping but sets Enabled, so it decides which reader boxes can be
        /// changed, and "00" also disables btActiveReader. Unknown codes leave every control as it
        /// is.
        /// </summary>
        private void SetReaderBits(string value)
        {
            switch (value)
            {
                case "00":
                    cbReaderLF.Enabled = false;
                    cbReaderHF.Enabled = false;
                    cbReaderUHF.Enabled = false;
                    btActiveReader.Enabled = false;
                    break;
                case "01":
                    cbReaderLF.Enabled = true;
                    cbReaderHF.Enabled = false;
                    cbReaderUHF.Enabled = false;
                    btActiveReader.Enabled = true;
                    break;
                case "02":
                    cbReaderLF.Enabled = false;
                    cbReaderHF.Enabled = true;
                    cbReaderUHF.Enabled = false;
                    btActiveReader.Enabled = true;
                    break;
                case "03":
                    cbReaderLF.Enabled = true;
                    cbReaderHF.Enabled = true;
                    cbReaderUHF.Enabled = false;
                    btActiveReader.Enabled = true;
                    break;
                case "04":
                    cbReaderLF.Enabled = false;
                    cbReaderHF.Enabled = false;
                    cbReaderUHF.Enabled = true;
                    btActiveReader.Enabled = true;
                    break;
                case "05":
                    cbReaderLF.Enabled = true;
                    cbReaderHF.Enabled = false;
                    cbReaderUHF.Enabled = true;
                    btActiveReader.Enabled = true;
                    break;
                case "06":
                    cbReaderLF.Enabled = false;
                    cbReaderHF.Enabled = true;
                    cbReaderUHF.Enabled = true;
                    btActiveReader.Enabled = true;
                    break;
                case "07":
                    cbReaderLF.Enabled = true;
                    cbReaderHF.Enabled = true;
                    cbReaderUHF.Enabled = true;
                    btActiveReader.Enabled = true;
                    break;
                default:
                    break;
            }
        }

        private void cbReaderLF_Click(object sender, EventArgs e)
        {
            // The Tag is cleared first so an unchecked box contributes an empty name to the button
            // text.
            cbReaderLF.Tag = "";
            if (cbReaderLF.Checked)
            {
                cbReaderLF.Tag = "LF";
            }

            CheckReaderBits();
        }

        private void cbReaderHF_Click(object sender, EventArgs e)
        {
            // Same steps as the LF handler, for the HF box.
            cbReaderHF.Tag = "";
            if (cbReaderHF.Checked)
            {
                cbReaderHF.Tag = "HF";
            }

            CheckReaderBits();
        }

        private void cbReaderUHF_Click(object sender, EventArgs e)
        {
            // Same steps as the LF handler, for the UHF box.
            cbReaderUHF.Tag = "";
            if (cbReaderUHF.Checked)
            {
                cbReaderUHF.Tag = "UHF";
            }

            CheckReaderBits();
        }

        private void btActiveReader_Click(object sender, EventArgs e)
        {
            bool Check = false;
            // The code is recomputed from the checkboxes at click time, so the button label and
            // the sent value agree.
            string Block = CheckReaderBits();

            InfoCommand = 2;
            MultiPenCommand = "cw 03";
            InfoAddEx(btActiveReader.Text, InfoCommand);
            InfoAddEx("Wait...", 2);
            try
            {
                btActiveReader.Enabled = false;

                InfoAdd2("> cw 09," + Block);
                // Sends "cw 09,<code>", for example "cw 09,03" for LF and HF. If the send throws,
                // Check stays false, the finally block logs ERROR and the exception still
                // propagates.
                Check = SendFString_COM("cw 09," + Block, false, 0, true);
            }
            finally
            {
                if (Check)
                {
                    InfoAddEx(btActiveReader.Text + " = OK", InfoCommand);
                }
                else
                {
                    InfoAddEx("ERROR", 2);
                }

                btActiveReader.Enabled = true;
            }
        }

        private void btCheckReaderConfig_Click(object sender, EventArgs e)
        {
            bool Check = false;

            InfoCommand = 2;

            // All reader boxes and btActiveReader are disabled before the device is queried.
            SetReaderBits("00");

            InfoAddEx(btCheckReaderConfig.Text, InfoCommand);
            InfoAddEx("Wait...", 2);
            try
            {
                btCheckReaderConfig.Enabled = false;

                MultiPenCommand = "cr 08";
                InfoAddEx("Check Hardware...", 2);
                // The hardware query cr 08 goes first, followed by a one-second wait before the
                // config query cr 09.
                Check = SendFString_COM("cr 08", false, 0, true);
                Delay(1000);
                InfoAddEx("Check Config...", 2);
                MultiPenCommand = "cr 09";
                // Check is overwritten here, so the OK or ERROR shown reflects only the cr 09
                // send.
                Check = SendFString_COM("cr 09", false, 0, true);
            }
            finally
            {
                if (Check)
                {
                    InfoAddEx(btCheckReaderConfig.Text + " = OK", InfoCommand);
                }
                else
                {
                    InfoAddEx("ERROR", 2);
                }

                btCheckReaderConfig.Enabled = true;
            }
        }

        private void btWriteNFC_Click(object sender, EventArgs e)
        {
            bool boolcheck = false;

            frmInputNFC f = new frmInputNFC(this);

            // The URI list is rebuilt on each click from the prefixes GetURI returns for codes
            // "01" to "04", and each item keeps both the prefix text and its code.
            f.cbURL.Items.Clear();

            f.cbURL.DisplayMember = "Text";
            f.cbURL.ValueMember = "Value";
            f.cbURL.Items.Add(new MyItem(myNFCTag.GetURI("01"), "01"));
            f.cbURL.Items.Add(new MyItem(myNFCTag.GetURI("02"), "02"));
            f.cbURL.Items.Add(new MyItem(myNFCTag.GetURI("03"), "03"));
            f.cbURL.Items.Add(new MyItem(myNFCTag.GetURI("04"), "04"));

            // NFCText holds the last chosen prefix plus the typed text, so the dialog opens with
            // the previous entry.
            f.SetNFCText(NFCText);

            if (f.ShowDialog(this) == DialogResult.OK)
            {
                // The chosen item's Name becomes WriteURI_Code and its Value becomes WriteURI_Key,
                // and the typed text is stored as WriteNDEF_Message.
                MyItem temp = (MyItem)f.cbURL.SelectedItem;

                myNFCTag.WriteNDEF_Message = f.txtURL.Text;
                myNFCTag.WriteURI_Code = temp.Name;
                myNFCTag.WriteURI_Key = temp.Value;

                NFCText = myNFCTag.WriteURI_Code + f.txtURL.Text;

                boolcheck = true;
            }

            // The dialog is disposed before any device traffic, and boolcheck carries the OK
            // result past it.
            if (f != null)
            {
                f.Dispose();
                f = null;
            }

            if (boolcheck)
            {
                try
                {
                    // The tag data is reset and IsSound turned off before the detect step.
                    myNFCTag.Clear();
                    IsSound = false;

                    EnableButtonEx(false);
                    cbConti.Checked = false;

                    SetCursor(1);

                    MultiPenCommand = "nfc1";
                    // Sends "td" with MultiPenCommand set to "nfc1", after which TagString is
                    // examined for a "[TAG]" marker.
                    SendFString_COM("td", false, 0, true);

                    // Over Bluetooth an extra second passes before TagString is read.
                    if (IsBluetooth)
                        Delay(1000);

                    // With an empty TagString nothing is written and nothing is logged.
                    if (!string.IsNullOrEmpty(TagString))
                    {
                        if (TagString.Contains("[TAG]"))
                        {
                            if (IsNFCTag(TagString))
                            {
                                MultiPenCommand = "nfc3";
                                InfoAddEx("Write NdefMessage...", 1);
                                // "tr 00 10" is sent under MultiPenCommand "nfc3" only when the
                                // tag passes IsNFCTag.
                                SendFString_COM("tr 00 10", false, 0, true);
                            }
                            else
                                InfoAddEx("No NFC Tag found", 1);
                        }
                        else
                            InfoAddEx("No NFC Tag found", 1);
                    }
                }
                finally
                {
                    // Buttons are re-enabled and SetCursor(0) runs even if a send throws.
                    EnableButtonEx(true);
                    SetCursor(0);
                }
            }
        }

        private void buttonX1_Click(object sender, EventArgs e)
        {
            // Empties the second info list.
            InfoBox2.Items.Clear();
        }

        private void button3_Click_1(object sender, EventArgs e)
        {
            // Stores block "05" and sixteen zero hex digits in the shared fields, then enables
            // NFCWriteTimer. Nothing is sent directly from this handler.
            NFCWriteBlock = "05";
            NFCWriteHex = "0000000000000000";
            NFCWriteTimer.Enabled = true;
        }

        private void cbDisplayHex_Click(object sender, EventArgs e)
        {
            // Text and Tag are updated before CheckDisplayBits runs, so it sees the new state.
            if (cbDisplayHex.Checked)
            {
                cbDisplayHex.Text = "Decimal";
                cbDisplayHex.Tag = "dec";
            }
            else
            {
                cbDisplayHex.Text = "Hexadecimal";
                cbDisplayHex.Tag = "hex";
            }

            CheckDisplayBits();
        }

        private void btCheckDisplayValue_Click(object sender, EventArgs e)
        {
            bool Check = false;

            InfoCommand = 2;

            InfoAddEx(btCheckDisplayValue.Text, InfoCommand);
            InfoAddEx("Wait...", 2);
            try
            {
                btCheckDisplayValue.Enabled = false;

                MultiPenCommand = "cr 03";
                InfoAddEx("Check Display..", 2);
                // Reads the display setting with "cr 03". The button is disabled only for the send
                // and re-enabled in finally.
                Check = SendFString_COM("cr 03", false, 0, true);
            }
            finally
            {
                if (Check)
                {
                    InfoAddEx(btCheckDisplayValue.Text + " = OK", InfoCommand);
                }
                else
                {
                    InfoAddEx("ERROR", 2);
                }

                btCheckDisplayValue.Enabled = true;
            }
        }

        private void button4_Click(object sender, EventArgs e)
        {
            // Shows whatever text CheckComports_Ex returns.
            MessageBox.Show(CheckComports_Ex());
        }

        private void InfoItem_Click_1(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Disposes the designer's components container only when disposing is true, then always
        /// calls the base Form's Dispose.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
