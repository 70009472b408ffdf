/*
 * Accumulates text from a tag reader in which each memory block appears as a marker such as [B04]:
 * followed by eight hex digits, and parses it once End is set to true. CheckNFCData collects
 * blocks B00 to B0F into BlockData along with hex and ASCII copies. When WriteStart is set, it
 * builds an NDEF URI message to write; otherwise it decodes the URI record it finds. Results leave
 * only through the NFCReadData and NFCWriteData events. Callers feed chunks through ReceiveStr,
 * then set End, and call Clear between tags.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Windows.Forms;

namespace TorviTec
{
    class NFCTag
    {
        /// <summary>
        /// Raised with the decoded URI text, or a not-found message, and whether a URI record was
        /// decoded.
        /// </summary>
        public delegate void GetNFCReadDataEventHandler(object sender, string Data, bool IsNfc);
        /// <summary>
        /// Raised with the hex string to write, the start block and a length field; this class
        /// passes "03" and "00".
        /// </summary>
        public delegate void SetNFCWriteDataEventHandler(object sender, string Data, string BlockNo, string BlockLength);
        public event GetNFCReadDataEventHandler NFCReadData;
        public event SetNFCWriteDataEventHandler NFCWriteData;

        private string UID0 { get; set; }
        private string UID1 { get; set; }
        private string UID2 { get; set; }
        private string BCC0 { get; set; }

        private string UID3 { get; set; }
        private string UID4 { get; set; }
        private string UID5 { get; set; }
        private string UID6 { get; set; }

        private string BCC1 { get; set; }
        private string INTN { get; set; }
        private string LOCK0 { get; set; }
        private string LOCK1 { get; set; }

        private string OPT0 { get; set; }
        private string OPT1 { get; set; }
        private string OPT2 { get; set; }
        private string OPT3 { get; set; }

        private string NDEF_Length { get; set; }
        private string NDEF_Data { get; set; }
        private string NDEF_Message { get; set; }
        private string NDEF_ASCII { get; set; }

        private string URI_Code { get; set; }
        private string URI_Key { get; set; }

        private int URI_Pos { get; set; }

        public string WriteNDEF_Message { get; set; }
        public string WriteURI_Key { get; set; }
        public string WriteURI_Code { get; set; }
        public bool WriteStart { get; set; }

        private string ReceiveData { get; set; }
        private string ReceiveDataASCII { get; set; }
        private string ReceiveDataHEX { get; set; }

        public bool IsNFC { get; set;}  
        public bool Start { get; set;}
        public string TagID { get; set; }

        public string NFCMessage { get; set; }

        /// <summary>
        /// Maps the URI identifier byte, written as two uppercase hex digits, to the prefix that is
        /// put in front of the record text; filled by InitData.
        /// </summary>
        private Dictionary<string, string> URI_Identifier_Code = null;
        /// <summary>
        /// Keyed "B00" to "B0F" from the last parse, each value holding eight hex digits.
        /// </summary>
        public Dictionary<string, string> BlockData = new Dictionary<string, string>();


        private bool fEnd;
        /// <summary>
        /// Write-only: each assignment appends to the buffer rather than replacing it, so a
        /// reader's output can arrive in pieces.
        /// </summary>
        public string ReceiveStr
        {
            set { SetInputData(value); }
        }

        public bool End
        {
            get
            {
                return fEnd;
            }
            set
            {
                fEnd = value;
                // Setting true parses everything appended so far; setting false, as Clear does,
                // parses nothing.
                if (value)
                    CheckNFCData();
            }
        }

        public NFCTag()
        {
            InitData();
            Clear();
        }

        public void Clear()
        {
            Start = false;
            End = false;
            IsNFC = false;
            WriteStart = false;


            NDEF_Length = string.Empty;
            NDEF_Data = string.Empty;
            NDEF_Message = string.Empty;
            NDEF_ASCII = string.Empty;

            // ReceiveData is reset here directly because assigning ReceiveStr only appends.
            ReceiveData = string.Empty;
            ReceiveDataASCII = string.Empty;
            ReceiveDataHEX = string.Empty;

            // Appends an empty string, so it leaves the buffer as reset above.
            ReceiveStr = string.Empty;
            TagID = string.Empty;
            URI_Code = string.Empty;

            NFCMessage = string.Empty;

            BlockData.Clear();
        }

        /// <summary>
        /// Same as the parameterless constructor, but also marks the tag as started and records its
        /// ID.
        /// </summary>
        public NFCTag(string TagID)
        {
            InitData();
            Clear();
            Start = true;
            this.TagID = TagID;
        }

        ~NFCTag()
        {
        }

        /// <summary>
        /// Returns an empty string for an unknown code such as "25", and for a null one, because
        /// the lookup exception is caught.
        /// </summary>
        public string GetURI(string index)
        {
            try
            {
                return URI_Identifier_Code[index];
            }
            catch (Exception ex)
            {
                return "";
            }

        }

        /// <summary>
        /// Keys must be uppercase two-digit hex, matching what Substring cuts from the hex buffer;
        /// a lowercase key would not match and would yield an empty prefix.
        /// </summary>
        private void InitData()
        {
            URI_Identifier_Code = new Dictionary<string, string>();
            URI_Identifier_Code.Add("00", "N/A");
            URI_Identifier_Code.Add("01", "http://www.");
            URI_Identifier_Code.Add("02", "https://www.");
            URI_Identifier_Code.Add("03", "http://");
            URI_Identifier_Code.Add("04", "https://");
            URI_Identifier_Code.Add("05", "tel:");
            URI_Identifier_Code.Add("06", "mailto:");
            URI_Identifier_Code.Add("07", "ftp://anonymous:anonymous@");
            URI_Identifier_Code.Add("08", "ftp://ftp.");
            URI_Identifier_Code.Add("09", "ftps://");
            URI_Identifier_Code.Add("0A", "sftp://");
            URI_Identifier_Code.Add("0B", "smb://");
            URI_Identifier_Code.Add("0C", "nfs://");
            URI_Identifier_Code.Add("0D", "ftp://");
            URI_Identifier_Code.Add("0E", "dav://");
            URI_Identifier_Code.Add("0F", "news:");
            URI_Identifier_Code.Add("10", "telnet://");
            URI_Identifier_Code.Add("11", "imap:");
            URI_Identifier_Code.Add("12", "rtsp://");
            URI_Identifier_Code.Add("13", "urn:");
            URI_Identifier_Code.Add("14", "pop:");
            URI_Identifier_Code.Add("15", "sip:");
            URI_Identifier_Code.Add("16", "sips:");
            URI_Identifier_Code.Add("17", "tftp:");
            URI_Identifier_Code.Add("18", "btspp://");
            URI_Identifier_Code.Add("19", "btl2cap://");
            URI_Identifier_Code.Add("1A", "btgoep://");
            URI_Identifier_Code.Add("1B", "tcpobex://");
            URI_Identifier_Code.Add("1C", "irdaobex://");
            URI_Identifier_Code.Add("1D", "file://");
            URI_Identifier_Code.Add("1E", "urn: epc: id:");
            URI_Identifier_Code.Add("1F", "urn: epc: tag:");
            URI_Identifier_Code.Add("20", "urn: epc: pat:");
            URI_Identifier_Code.Add("21", "urn: epc: raw:");
            URI_Identifier_Code.Add("22", "urn: epc:");
            URI_Identifier_Code.Add("23", "urn: nfc:");
            URI_Identifier_Code.Add("24", "RFU");
        }

        /// <summary>
        /// Returns 0 for text that is not valid hex, which CheckNFCData treats like a zero record
        /// length.
        /// </summary>
        public int HexToInt(string Input)
        {
            try
            {
                return Convert.ToInt32(Input, 16);
            }
            catch (Exception Ex)
            {
                return 0;
            }
        }

        /// <summary>
        /// Writes each character's code as at least two uppercase hex digits, e.g. "abc" gives
        /// "616263"; codes above 0xFF produce more digits.
        /// </summary>
        public string ASCIIToHex(string Input)
        {
            StringBuilder Sb = new StringBuilder();

            foreach (char S in Input)
            {
                Sb.Append(Convert.ToInt32(S).ToString("X2"));
            }

            return Sb.ToString();
        }

        /// <summary>
        /// Decodes consecutive digit pairs, so a trailing odd digit is ignored; a pair that is not
        /// hex makes Convert.ToByte throw FormatException.
        /// </summary>
        public string HexToASCII(string Input)
        {
            StringBuilder Sb = new StringBuilder();

            for (int i = 0; i <= Input.Length - 2; i += 2)
            {
                Sb.Append(Convert.ToChar(Convert.ToByte(Input.Substring(i, 2), 16)));
            }

            return Sb.ToString();
        }
        private void SetInputData(string value)
        {
            ReceiveData += value;
        }

        /// <summary>
        /// Splits blocks B00 to B03 into single bytes; all four must be in BlockData, otherwise the
        /// dictionary indexer throws KeyNotFoundException.
        /// </summary>
        private void CheckNFCBlockData()
        {
            UID0 = BlockData["B00"].Substring(0, 2);
            UID1 = BlockData["B00"].Substring(2, 2);
            UID2 = BlockData["B00"].Substring(4, 2);
            BCC0 = BlockData["B00"].Substring(6, 2);

            UID3 = BlockData["B01"].Substring(0, 2);
            UID4 = BlockData["B01"].Substring(2, 2);
            UID5 = BlockData["B01"].Substring(4, 2);
            UID6 = BlockData["B01"].Substring(6, 2);

            BCC1 = BlockData["B02"].Substring(0, 2);
            INTN = BlockData["B02"].Substring(2, 2);
            LOCK0 = BlockData["B02"].Substring(4, 2);
            LOCK1 = BlockData["B02"].Substring(6, 2);

            OPT0 = BlockData["B03"].Substring(0, 2);
            OPT1 = BlockData["B03"].Substring(2, 2);
            OPT2 = BlockData["B03"].Substring(4, 2);
            OPT3 = BlockData["B03"].Substring(6, 2);
        }

        private void CheckNFCData()
        {
            IsNFC = false;
            int Length = 0;
            string Block = "B", Message = "";
            int MessageLength = 0;
            int PosNR = 0;
            BlockData.Clear();
            ReceiveDataASCII = string.Empty;
            ReceiveDataHEX = string.Empty;

            // Only the first occurrence of each marker counts, and blocks are appended in block
            // order rather than arrival order, so hex offsets match tag memory as long as no block
            // is missing.
            for (int i = 0; i <= 15; i++)
            {
                // Markers use two uppercase hex digits, e.g. i = 10 gives "[B0A]:".
                Block = "[B" + i.ToString("X2") + "]:";
                PosNR = ReceiveData.IndexOf(Block);

                if (PosNR >= 0)
                {
                    Block = ReceiveData.Substring(PosNR, Block.Length);
                    // Takes the eight hex digits (four bytes) after the marker; if fewer than
                    // eight characters remain, Substring throws.
                    Message = ReceiveData.Substring(PosNR + Block.Length, 8);
                    BlockData.Add(GetBlockNr(Block), Message);
                    ReceiveDataHEX += Message;
                    ReceiveDataASCII += HexToASCII(Message);
                }
            }

            // At least ten of the sixteen blocks must be found before anything is written or
            // decoded; otherwise no event is raised.
            if (BlockData.Count >= 10 && ReceiveDataHEX.Length >= 48)
            {
                if (WriteStart)
                {
                    Message = BlockData["B03"];

                    // The capability container in block 03 is always written as E1101200, whatever
                    // the tag held.
                    if (Message != "E1101200")
                        Message = "E1101200";

                    Message += "03" + (WriteNDEF_Message.Length + 5).ToString("X2") + "D101"; //Rechnet Länge die mitgesendet wird und hängt es hinter E1101200 03 un weitere
                    // The layout is 03, length, D1, 01, payload length, 55, identifier code, text,
                    // FE. For "abc" with key "01" this gives 03 08 D101 04 55 01 616263 FE: the
                    // first length counts five header bytes plus the text, and the payload length
                    // counts the code byte plus the text. WriteNDEF_Message must be set, and
                    // shorter than 251 characters for both lengths to stay two digits.
                    Message += (WriteNDEF_Message.Length + 1).ToString("X2") + "55" + WriteURI_Key;
                    Message += ASCIIToHex(WriteNDEF_Message) + "FE";

                    // Sent as one string that starts at block 03.
                    SetNFCWriteData(Message, "03", "00");
                }
                else
                {
                    // A quick screen: the hex must contain "55" and the ASCII "U" somewhere before
                    // the record is searched.
                    bool IsURI = ReceiveDataHEX.Contains("55") && ReceiveDataASCII.Contains("U");
                    if (!IsURI)
                    {
                        SetNFCReadData("No NFC Tag found", false);
                        return;
                    }
                    //Find index of UIR identifier 55
                    // It is a whole byte after blocks 00 to 03 (serial number, lock, capability).
                    URI_Pos = ReceiveDataHEX.IndexOf("55", 32);
                    // A match at an odd offset straddles two bytes, so the search moves on; when
                    // none is left IndexOf returns -1, and -1 % 2 is -1, which ends the loop.
                    while (URI_Pos % 2 == 1)
                        URI_Pos = ReceiveDataHEX.IndexOf("55", URI_Pos + 1);
                    if (URI_Pos == -1)
                    {
                        SetNFCReadData("No NFC Tag found", false);
                        return;
                    }
                    // Only checks that FE occurs somewhere in the hex.
                    int PosTer = ReceiveDataHEX.IndexOf("FE");
                    if (PosTer == -1)
                    {
                        SetNFCReadData("No NFC Tag found", false);
                        return;
                    }
                    //Get NFC tag id and etc.
                    CheckNFCBlockData();

                    //Get n-length of NDEF data of the following URI
                    NDEF_Length = ReceiveDataHEX.Substring(URI_Pos - 2, 2);
                    // The byte just before 55 is the payload length, counting the identifier byte
                    // plus the text; a zero or non-hex value gives 0 and the not-found event.
                    Length = HexToInt(NDEF_Length);
                    if (Length > 0)
                    {
                        // Fewer than Length bytes after 55 make Substring throw
                        // ArgumentOutOfRangeException.
                        NDEF_Data = ReceiveDataHEX.Substring(URI_Pos + 2, Length * 2);
                    }
                    else
                    {
                        SetNFCReadData("No NFC Tag found", false);
                        return;
                    }

                    URI_Key = NDEF_Data.Substring(0, 2);
                    URI_Code = GetURI(URI_Key);

                    NDEF_ASCII = HexToASCII(NDEF_Data.Substring(2));
                    NFCMessage = URI_Code + NDEF_ASCII;
                    IsNFC = true;

                    SetNFCReadData(NFCMessage, IsNFC);
                }
            }
        }

        /// <summary>
        /// The event fires only when a handler is attached; otherwise the result is dropped.
        /// </summary>
        private void SetNFCReadData(string Data, bool IsNFC)
        {
            if (NFCReadData != null)
            {
                NFCReadData(this, Data, IsNFC);

            }
        }

        private void SetNFCWriteData(string Data, string BlockNo, string BlockLength)
        {
            if (NFCWriteData != null)
                NFCWriteData(this, Data, BlockNo, BlockLength);
        }
        /// <summary>
        /// Returns the text between the first "[" and the first "]", e.g. "[B0A]:" gives "B0A"; the
        /// result is empty if either bracket is missing.
        /// </summary>
        private string GetBlockNr(string input)
        {
            string myResult = string.Empty;
            int First = input.IndexOf("[");
            int Last = input.IndexOf("]");

            if (First >= 0)
            {
                if (Last >= 0)
                {
                    myResult = input.Substring(First + 1, Last - First - 1);
                }
            }
            return myResult;
        }

    }
}
