/*
 * Converts identification numbers into sets of hex block strings; the fixed first block and the
 * bit handling depend on the mode chosen by TagConvert, and the class also carries general hex,
 * binary and ASCII string helpers. On the ISO path, the five code properties are formatted to
 * fixed-width hex and, once all five have been set, packed into a 64-bit string of '0'/'1'
 * characters. Setting Active to true then runs a bit-serial CRC over that string, lays data, CRC,
 * separator bits and trailer into a 128-bit frame, and cuts it into hex for Block_1 to Block_5. On
 * the Unique path, the ten hex digits of UniqueNr get row and column parity bits and are packed
 * into three 8-digit blocks. The steps share instance fields rather than parameters, so the
 * property setters must run before Active is set and results are read from the Block_ properties.
 */
using System;
using System.Linq;
using System.Text;


namespace ConvertTagLib
{
    public class TConvertTagDRADELOR
    {
        /// <summary>
        /// Backing store for BinaerOut; BinaerValue writes the 64-bit data string here, and every
        /// ISO conversion clears it again.
        /// </summary>
        private string fTestValue;
        /// <summary>
        /// Backing field for Active. The ISO conversions reset it to false themselves, so Active
        /// reads false after any of them but stays true after a Unique conversion.
        /// </summary>
        private bool fActive;

        /// <summary>
        /// Raw values of the five ISO code properties; each setter also refreshes the matching hex
        /// string and re-runs BinaerValue.
        /// </summary>
        private long fNatCode;
        private long fCouCode;
        private long fDaBlock;
        private long fReCode;
        private long fAnimal;

        /// <summary>
        /// The 128-bit frame as 8 rows of 16 '0'/'1' characters, filled by SetTH4005MBlock and read
        /// row by row by MakeQ5ISOtmpBloecke.
        /// </summary>
        private char[,] H4005 = new char[8, 16];
        private char[,] H4005BDE = new char[8, 16];
        private char[] Calculated_CRC = new char[16];

        /// <summary>
        /// Work table for the bit-serial CRC: C_Polynome marks the tap positions and C_National
        /// holds one register state per shift step.
        /// </summary>
        public class tCRC_Calc
        {
            /// <summary>
            /// Sixteen spaces until SetCRC_CalcBlock assigns the tap pattern; only characters 1 to
            /// 15 are ever read.
            /// </summary>
            public string C_Polynome = "                ";
            /// <summary>
            /// Row 0 stays all '0' as the start register. Row x (1 to 80) holds the bit fed in at
            /// step x in column 0 and the register after that step in columns 1 to 16, so row 80,
            /// columns 16 down to 1, is the finished CRC.
            /// </summary>
            public char[,] C_National = new char[81, 17];
        }

        public class tBackCRC_Calc
        {
            public string B_StartValue;
            public string[] B_National = new string[38];
            public string[] B_Country = new string[10];
            public string B_Datablock49 = String.Empty;
            public string[] B_Reserve = new string[14];
            public string B_Animalflag64 = String.Empty;
            public string[] B_CRCFlag = new string[16];            
        }

        /// <summary>
        /// Bit strings built by BinaerValue: 38 bits national, 10 country, 14 reserved, and data
        /// block and animal trimmed to start at their first '1'.
        /// </summary>
        private string BNatCode = String.Empty;
        private string BCouCode = String.Empty;
        private string BDaBlock = String.Empty;
        private string BAnimal = String.Empty;
        private string BReCode = String.Empty;

        /// <summary>
        /// Upper-case hex text of the code properties with minimum widths 10, 3, 1, 4 and 1;
        /// BinaerValue does nothing until all five are non-empty.
        /// </summary>
        private string HNatCode = String.Empty;
        private string HCouCode = String.Empty;
        private string HDaBlock = String.Empty;
        private string HAnimal = String.Empty;
        private string HReCode = String.Empty;

        /// <summary>
        /// The eight 16-bit frame rows, four hex digits each, set by MakeQ5ISOtmpBloecke and paired
        /// into Block_2 to Block_5; Make5557ISOBlock overwrites them with complemented values.
        /// </summary>
        private string EBlock1 = String.Empty;
        private string EBlock2 = String.Empty;
        private string EBlock3 = String.Empty;
        private string EBlock4 = String.Empty;
        private string EBlock5 = String.Empty;
        private string EBlock6 = String.Empty;
        private string EBlock7 = String.Empty;
        private string EBlock8 = String.Empty;

        /// <summary>
        /// Shared CRC state; SetCRC_CalcBlock reassigns the tap pattern and every table cell on
        /// each ISO conversion, so nothing carries over between runs.
        /// </summary>
        public tCRC_Calc CRC_Calc = new tCRC_Calc();
        public tBackCRC_Calc BackCRC_Calc = new tBackCRC_Calc();

        /// <summary>
        /// Ten hex digits read by the Unique conversions; fewer than ten characters or a non-hex
        /// character makes the conversion throw.
        /// </summary>
        private string fUniqueNr = String.Empty;
        /// <summary>
        /// Current 64-bit CRC input as '0'/'1' characters: national at positions 0 to 37, country
        /// 38 to 47, data block 48, reserved 49 to 62, animal 63. SetCRC_CalcBlock zeroes it
        /// midway, so a property must be set again before each ISO conversion to reload the data.
        /// </summary>
        private string Data_Check_CRC = "0000000000000000000000000000000000000000000000000000000000000000";

        public TConvertTagDRADELOR()
        {

        }

        ~TConvertTagDRADELOR()
        {

        }

        public string Version
        {
            get { return "Version V1.1 (28.09.2016)"; }
        }

        /// <summary>
        /// Selects the conversion that Active runs; any text TAGConversion does not match, null
        /// included, makes Active fall back to false.
        /// </summary>
        public string TagConvert { get; set; }
        /// <summary>
        /// Output hex blocks: eight digits each for Block_1 to Block_3 in the Unique modes, which
        /// leave Block_4 and Block_5 empty, and for all five blocks in the ISO modes.
        /// </summary>
        public string Block_1 { get; set; }
        public string Block_2 { get; set; }
        public string Block_3 { get; set; }
        public string Block_4 { get; set; }
        public string Block_5 { get; set; }
        /// <summary>
        /// Optional override: when non-empty at the time BinaerValue runs, this string replaces the
        /// packed code bits as CRC input, and it must then hold at least 64 '0'/'1' characters.
        /// </summary>
        public string BinaerIn{ get; set; }

        /// <summary>
        /// Returns the 64-bit data string from the last BinaerValue run; null before the first run
        /// and empty after any ISO conversion, since those clear it.
        /// </summary>
        public string BinaerOut
        {
            get { return fTestValue; }
            set { fTestValue = value; }
        }

        public string UniqueNr
        {
            get { return fUniqueNr; }
            set { fUniqueNr = value; }
        }

        /// <summary>
        /// Setting true runs the conversion named by TagConvert at once; setting false only clears
        /// the five blocks and keeps the code properties and data. An exception thrown by a
        /// conversion propagates with fActive already set to true.
        /// </summary>
        public bool Active
        {
            get { return fActive; }
            set
            {
                fActive = value;
                if (fActive)
                {
                    // TAGConversion returns -1 only when no mode matched; every conversion method
                    // itself returns 0.
                    if (TAGConversion() == -1)
                    {
                        fActive = false;
                    }
                }
                else
                {
                    Block_1 = "";
                    Block_2 = "";
                    Block_3 = "";
                    Block_4 = "";
                    Block_5 = "";
                }
            }
        }

        /// <summary>
        /// Each of these setters feeds BinaerValue, so all five, and BinaerIn if used, must be
        /// assigned before Active; their order among themselves does not matter.
        /// </summary>
        public long NationalCode
        {
            get { return fNatCode; }
            set { fNatCode = value; SetNatCode(); }
        }

        public long CountryCode
        {
            get { return fCouCode; }
            set { fCouCode = value; SetCouCode(); }
        }

        public long DataBlock
        {
            get { return fDaBlock; }
            set { fDaBlock = value; SetDaBlock(); }
        }

        public long ReservedCode
        {
            get { return fReCode; }
            set { fReCode = value; SetReCode(); }
        }

        public long Animal
        {
            get { return fAnimal; }
            set { fAnimal = value; SetAnimal(); }
        }

        private void SetNatCode()
        {
            // "X10" is a minimum width: 1 becomes "0000000001". A value needing more than ten hex
            // digits produces longer text, and BinaerValue then reads only the first ten digits of
            // it.
            HNatCode = fNatCode.ToString("X10");
            BinaerValue();
        }

        private void SetCouCode()
        {
            // Three hex digits cover the 10 bits BinaerValue keeps from this field.
            HCouCode = fCouCode.ToString("X3");
            BinaerValue();
        }

        private void SetDaBlock()
        {
            // BinaerValue keeps only the first character of the trimmed bits, so in practice only
            // zero versus non-zero matters for this field and for Animal.
            HDaBlock = fDaBlock.ToString("X1");
            BinaerValue();
        }

        private void SetReCode()
        {
            // Four hex digits supply the 14 reserved bits: the low 6 of the first byte and all 8
            // of the second.
            HReCode = fReCode.ToString("X4");
            BinaerValue();
        }

        private void SetAnimal()
        {
            HAnimal = fAnimal.ToString("X1");
            BinaerValue();
        }

        /// <summary>
        /// Packs the five hex strings into Data_Check_CRC and BinaerOut. It returns early until
        /// every hex string has been set once, which is why the properties can be assigned in any
        /// order.
        /// </summary>
        private void BinaerValue()
        {
            if (String.IsNullOrEmpty(HNatCode))
            {
                return;
            }
            if (String.IsNullOrEmpty(HCouCode))
            {
                return;
            }
            if (String.IsNullOrEmpty(HDaBlock))
            {
                return;
            }
            if (String.IsNullOrEmpty(HReCode))
            {
                return;
            }
            if (String.IsNullOrEmpty(HAnimal))
            {
                return;
            }
            // Set Data in binäers
            BNatCode = "0000000000000000000000000000000000000000000000000000000000000000";

            int zn;

            string zbin;
            string zbin0;
            string zbin1;
            string zbin2;
            string zbin3;

            // Each hex pair becomes a 16-bit string whose last 8 characters are the byte; from the
            // first pair only the low 6 bits are kept, giving 6 + 4 × 8 = 38 bits. Example:
            // "0000000001" yields 37 zeros followed by a '1'.
            zbin = IntToBin(HexToInt(HNatCode.Substring(0, 2)), 16);
            zbin0 = IntToBin(HexToInt(HNatCode.Substring(2, 2)), 16);
            zbin1 = IntToBin(HexToInt(HNatCode.Substring(4, 2)), 16);
            zbin2 = IntToBin(HexToInt(HNatCode.Substring(6, 2)), 16);
            zbin3 = IntToBin(HexToInt(HNatCode.Substring(8, 2)), 16);

            BNatCode = zbin.Substring(10, 6) +
                       zbin0.Substring(8, 8) +
                       zbin1.Substring(8, 8) +
                       zbin2.Substring(8, 8) +
                       zbin3.Substring(8, 8);

            BCouCode = "0000000000";
            // The first hex digit contributes its low 2 bits and the next pair 8 bits, 10 in all;
            // 999 = "3E7" gives "11" + "11100111".
            zbin = IntToBin(HexToInt(HCouCode.Substring(0, 1)), 16);
            zbin0 = IntToBin(HexToInt(HCouCode.Substring(1, 2)), 16);

            BCouCode = zbin.Substring(14, 2) +
                       zbin0.Substring(8, 8);

            // Trims leading zeros: 1 gives "0000000000000001", whose first '1' is at index 15, so
            // the result is "1"; 0 has no '1' and keeps "0". Only the first character is used
            // below.
            BDaBlock = "0";
            String zbin16 = IntToBin(HexToInt(HDaBlock), 16);
            zn = zbin16.IndexOf("1");
            if (zn > 0)
            {
                BDaBlock = zbin16.Substring(zn);
            }

            BReCode = "00000000000000";
            zbin = IntToBin(HexToInt(HReCode.Substring(0, 2)), 16);
            zbin0 = IntToBin(HexToInt(HReCode.Substring(2, 2)), 16);

            // The low 6 bits of the first byte plus the whole second byte make 14 bits; 0 gives
            // fourteen zeros.
            BReCode = zbin.Substring(10, 6) +
                      zbin0.Substring(8, 8);

            BAnimal = "0";
            zbin16 = IntToBin(HexToInt(HAnimal), 16);
            zn = zbin16.IndexOf("1");
            // Same trimming as for the data block, here also accepting a '1' at index 0.
            if (zn >= 0)
            {
                BAnimal = zbin16.Substring(zn);
            }

            Data_Check_CRC = "0000000000000000000000000000000000000000000000000000000000000000";
            // The Substring widths match the lengths built above, so the packed string is 38 + 10
            // + 1 + 14 + 1 = 64 characters for values within range.
            if (String.IsNullOrEmpty(BinaerIn))
            {
                Data_Check_CRC = BNatCode.Substring(0, 38) +
                     BCouCode.Substring(0, 10) +
                     BDaBlock.Substring(0, 1) +
                     BReCode.Substring(0, 14) +
                     BAnimal.Substring(0, 1);
            }
            else
            {
                // Taken as given, without a length or character check; SetCRC_CalcBlock later
                // indexes up to position 63.
                Data_Check_CRC = BinaerIn;
            }            
            fTestValue = Data_Check_CRC;
        }

        private int TAGConversion()
        {
            // Stays -1 when no case matches, which tells the Active setter to switch back off.
            int zback = -1;

            switch (TagConvert)
            {
                case "Q5ToUnique":
                    zback = CalcQ5ToUnique();
                    break;
                case "Q5ToISO":
                    zback = CalcQ5ToIso();
                    break;
                case "HitagToISO":
                    zback = CalcHitagToISO();
                    break;
                case "HitagToUnique":
                    zback = CalcHitagToUnique();
                    break;
                case "A5557ToUnique":
                    zback = CalcA5557ToUnique();
                    break;
                case "A5557ToISO":
                    zback = CalcA5557ToISO();
                    break;
                case "Hitag2ToUnique":
                    zback = CalcHitag2ToUnique();
                    break;
                case "HitagMueToISO":
                     zback = CalcHitagMueToISO();
                    break;
                case "EM4305ToISO":
                    zback = CalcEM4305ToISO();
                    break;
            }
            return zback;
        }

        /// <summary>
        /// Splits 16 hex digits into five fields of a 64-bit string: bit 0 animal, 1 to 14
        /// reserved, 15 data block, 16 to 25 country, 26 to 63 national; Reverse first flips the
        /// whole bit order. All outputs stay -1 when the length is not 16, and any failure is
        /// rethrown as ArgumentException carrying only the original message.
        /// </summary>
        public void CalcHEXStringToISOData(string Data, ref long National_Code, ref long Country_Code, ref long Data_Block, ref long Reserved_Code, ref long Animal_Flag, bool Reverse)
        {

            try
            {
                National_Code = -1;
                Country_Code = -1;
                Data_Block = -1;
                Reserved_Code = -1;
                Animal_Flag = -1;

                String BinNC = "";
                String DataISO = "";

                // Returns with all five outputs still -1; the caller can test any of them for -1.
                if (Data.Length != 16)
                {
                    return;
                }

                // Four groups of four hex digits, each rendered as 16 bits, give exactly 64
                // characters.
                BinNC = IntToBin(HexToInt(Data.Substring(0, 4)), 16);
                BinNC += IntToBin(HexToInt(Data.Substring(4, 4)), 16);
                BinNC += IntToBin(HexToInt(Data.Substring(8, 4)), 16);
                BinNC += IntToBin(HexToInt(Data.Substring(12, 4)), 16);

                // Reverse turns the whole 64-bit string around, so index 0 becomes the last bit of
                // the hex input.
                if (Reverse)
                {
                    DataISO = GetInverted(BinNC);
                }
                else
                {
                    DataISO = BinNC;
                }

                // Example: "0000000000000001" without Reverse gives National_Code 1 and all other
                // fields 0; with Reverse the '1' moves to index 0 and Animal_Flag becomes 1
                // instead.
                National_Code = BinToIntEx(DataISO.Substring(26, 38));
                Country_Code = BinToIntEx(DataISO.Substring(16, 10));
                Reserved_Code = BinToIntEx(DataISO.Substring(1, 14));
                // Single characters parsed as decimal, so both are 0 or 1.
                Data_Block = Convert.ToInt64(DataISO.Substring(15, 1));
                Animal_Flag = Convert.ToInt64(DataISO.Substring(0, 1));

            }

            catch (Exception ex)
            {
                throw new ArgumentException(ex.Message);
            }

        }

        /// <summary>
        /// Each hex pair becomes exactly 8 bits, so "A5" gives "10100101"; an empty string gives an
        /// empty result.
        /// </summary>
        public string CalcISOToBinaery(string Data)
        {

           StringBuilder BinOut = new StringBuilder();

            if (Data.Length % 2 != 0)
                throw new ArgumentException("The length must be a multiple of 2", "Data");

            // Steps by two; the length check above makes sure the last pair is complete.
            for (int i = 0; i <= Data.Length - 2; i += 2)
            {
                BinOut.Append(IntToBin(HexToInt(Data.Substring(i, 2)), 8));
            }

            return BinOut.ToString();
        }

        /// <summary>
        /// Builds the same field order that CalcHEXStringToISOData reads, then reverses the bits
        /// within each byte and renders each byte as two hex digits, 16 digits in all.
        /// </summary>
        public string CalcISODataToHexString(string National_Code, string Country_Code, string Data_Block, string Reserved_Code, string Animal_Flag)
        {

            string zbin;
            string zbin1;
            string zbin2;
            string zbin3;
            string zbin4;
            string zbin5;

            string zback = String.Empty;

            // Animal_Flag and Data_Block are appended as given, so each must be a single '0' or
            // '1'. Longer text, or numbers wider than 14, 10 or 38 bits, lengthens zbin5 and
            // shifts every later byte, because the padding never truncates.
            zbin = Animal_Flag;
            zbin1 = Int64ToBin(Convert.ToInt64(Reserved_Code), 14);
            zbin2 = Data_Block;
            zbin3 = Int64ToBin(Convert.ToInt64(Country_Code), 10);
            zbin4 = Int64ToBin(Convert.ToInt64(National_Code), 38);

            // For valid input this is 1 + 14 + 1 + 10 + 38 = 64 characters, which the eight 8-bit
            // slices below consume exactly.
            zbin5 = zbin + zbin1 + zbin2 + zbin3 + zbin4;

            // Example: a zbin5 starting "10000000" (animal flag 1, reserved 0) reverses to
            // "00000001", giving "01" as the first two digits.
            zback = BinToHexPDA(GetInverted(zbin5.Substring(0, 8)));
            zback += BinToHexPDA(GetInverted(zbin5.Substring(8, 8)));
            zback += BinToHexPDA(GetInverted(zbin5.Substring(16, 8)));
            zback += BinToHexPDA(GetInverted(zbin5.Substring(24, 8)));
            zback += BinToHexPDA(GetInverted(zbin5.Substring(32, 8)));
            zback += BinToHexPDA(GetInverted(zbin5.Substring(40, 8)));
            zback += BinToHexPDA(GetInverted(zbin5.Substring(48, 8)));
            zback += BinToHexPDA(GetInverted(zbin5.Substring(56, 8)));

            return zback;

        }

        /// <summary>
        /// Encodes UniqueNr as a 64-bit stream: nine '1' header bits, each of the ten digits as 4
        /// bits plus a parity bit, four column-parity bits and a final '0'. The stream is cut into
        /// bytes and placed after a fixed 4-byte first block, forming Block_2 (leading FF) and
        /// Block_3.
        /// </summary>
        private int CalcQ5ToUnique()
        {
            int zerror = 0;

            // zbit row 0 holds each digit's 4 bits and row 1 its parity bit, with column 10 used
            // for column parity and the stop bit; zhit holds the three output blocks as four
            // 2-digit bytes each.
            string[,] zbit = new string[2, 11];
            string[,] zhit = new string[3, 4];

            int z;
            int z0;
            int z1;
            int z2;
            int z3;

            string zinv = "00000000";
            string zinv1 = "00000000";
            string zinv2 = "00000000";
            
            string zbin;
            string zbin1;
            string zbin2;

            // clear Arrays
            for (int x = 0; x <= 1; x++)
            {
                for (int y = 0; y <= 10; y++)
                {
                    zbit[x, y] = "0000";
                }
            }
            for (int x = 0; x <= 2; x++)
            {
                for (int y = 0; y <= 3; y++)
                {
                    zhit[x, y] = "00";
                }
            }

            // Reads only the first ten characters; a shorter UniqueNr throws
            // IndexOutOfRangeException and a non-hex character throws FormatException.
            for (int i = 0; i <= 9; i++)
            {
                String zdigit = UniqueNr[i].ToString();
                int zdigitValue = HexToInt(zdigit);
                String zdigitBin = IntToBin(zdigitValue, 16);
                // Keeps the low 4 bits of the 16-bit string: 'A' (10) gives "1010".
                zbit[0, i] = zdigitBin.Substring(12, 4);

                zbin = zbit[0, i];
                z = 0;
                for (int x = 0; x <= 3; x++)
                {
                    z = z + Convert.ToInt32(zbin[x].ToString());
                }

                // Even parity per digit: "1010" has two ones so the bit is "0", "0111" has three
                // so it is "1"; sums of 0 and 4 fall to the default "0".
                switch (z)
                {
                    case 1:
                        zbit[1, i] = "1";
                        break;
                    case 2:
                        zbit[1, i] = "0";
                        break;
                    case 3:
                        zbit[1, i] = "1";
                        break;
                    default:
                        zbit[1, i] = "0";
                        break;
                }
            }

            // Fixed first block for this mode.
            zhit[0, 0] = "60";
            zhit[0, 1] = "01";
            zhit[0, 2] = "F0";
            zhit[0, 3] = "04";

            // Eight header ones; the ninth is the '1' that opens the next byte.
            zhit[1, 0] = "FF";

            // Each byte is built as a 16-character string with eight leading zeros because
            // BinToInt requires a multiple of 8; the value then fits two hex digits. This byte is
            // the ninth header bit, digit 0 with its parity bit, and the first two bits of digit
            // 1.
            zbin = "000000001" + zbit[0, 0][0].ToString() + zbit[0, 0][1].ToString() + zbit[0, 0][2].ToString() + zbit[0, 0][3].ToString() + zbit[1, 0] + zbit[0, 1][0].ToString() + zbit[0, 1][1].ToString();


            zbin2 = BinToInt(zbin).ToString("X2");
            zhit[1, 1] = zbin2;

            // The following bytes continue the same stream without gaps, so a digit and its parity
            // bit can straddle two bytes.
            zbin = "00000000" + zbit[0, 1][2].ToString() + zbit[0, 1][3].ToString() + zbit[1, 1] + zbit[0, 2][0].ToString() + zbit[0, 2][1].ToString() + zbit[0, 2][2].ToString() + zbit[0, 2][3].ToString() + zbit[1, 2];
            zbin2 = BinToInt(zbin).ToString("X2");
            zhit[1, 2] = zbin2;

            zbin = "00000000" + zbit[0, 3][0].ToString() + zbit[0, 3][1].ToString() + zbit[0, 3][2].ToString() + zbit[0, 3][3].ToString() + zbit[1, 3] + zbit[0, 4][0].ToString() + zbit[0, 4][1].ToString() + zbit[0, 4][2].ToString();
            zbin2 = BinToInt(zbin).ToString("X2");
            zhit[1, 3] = zbin2;

            zbin = "00000000" + zbit[0, 4][3].ToString() + zbit[1, 4] + zbit[0, 5][0].ToString() + zbit[0, 5][1].ToString() + zbit[0, 5][2].ToString() + zbit[0, 5][3].ToString() + zbit[1, 5] + zbit[0, 6][0].ToString();
            zbin2 = BinToInt(zbin).ToString("X2");
            zhit[2, 0] = zbin2;

            zbin = "00000000" + zbit[0, 6][1].ToString() + zbit[0, 6][2].ToString() + zbit[0, 6][3].ToString() + zbit[1, 6] + zbit[0, 7][0].ToString() + zbit[0, 7][1].ToString() + zbit[0, 7][2].ToString() + zbit[0, 7][3].ToString();
            zbin2 = BinToInt(zbin).ToString("X2");
            zhit[2, 1] = zbin2;

            zbin = "00000000" + zbit[1, 7] + zbit[0, 8][0].ToString() + zbit[0, 8][1].ToString() + zbit[0, 8][2].ToString() + zbit[0, 8][3].ToString() + zbit[1, 8] + zbit[0, 9][0].ToString() + zbit[0, 9][1].ToString();
            zbin2 = BinToInt(zbin).ToString("X2");
            zhit[2, 2] = zbin2;


            z0 = 0;
            z1 = 0;
            z2 = 0;
            z3 = 0;

            // Counts the ones in each of the four bit positions over all ten digits, giving 0 to
            // 10.
            for (int x = 0; x <= 9; x++)
            {
                z0 = z0 + Convert.ToInt32(zbit[0, x][0].ToString());
            }
            for (int x = 0; x <= 9; x++)
            {
                z1 = z1 + Convert.ToInt32(zbit[0, x][1].ToString());
            }
            for (int x = 0; x <= 9; x++)
            {
                z2 = z2 + Convert.ToInt32(zbit[0, x][2].ToString());
            }
            for (int x = 0; x <= 9; x++)
            {
                z3 = z3 + Convert.ToInt32(zbit[0, x][3].ToString());
            }
            // An even count gives 0 and an odd count 1, so each position's ones, parity bit
            // included, add up to an even number.
            switch (z0)
            {
                case 0:
                    z0 = 0;
                    break;
                case 2:
                    z0 = 0;
                    break;
                case 4:
                    z0 = 0;
                    break;
                case 6:
                    z0 = 0;
                    break;
                case 8:
                    z0 = 0;
                    break;
                case 10:
                    z0 = 0;
                    break;
                default:
                    z0 = 1;
                    break;

            }
            switch (z1)
            {
                case 0:
                    z1 = 0;
                    break;
                case 2:
                    z1 = 0;
                    break;
                case 4:
                    z1 = 0;
                    break;
                case 6:
                    z1 = 0;
                    break;
                case 8:
                    z1 = 0;
                    break;
                case 10:
                    z1 = 0;
                    break;
                default:
                    z1 = 1;
                    break;

            }
            switch (z2)
            {
                case 0:
                    z2 = 0;
                    break;
                case 2:
                    z2 = 0;
                    break;
                case 4:
                    z2 = 0;
                    break;
                case 6:
                    z2 = 0;
                    break;
                case 8:
                    z2 = 0;
                    break;
                case 10:
                    z2 = 0;
                    break;
                default:
                    z2 = 1;
                    break;

            }
            switch (z3)
            {
                case 0:
                    z3 = 0;
                    break;
                case 2:
                    z3 = 0;
                    break;
                case 4:
                    z3 = 0;
                    break;
                case 6:
                    z3 = 0;
                    break;
                case 8:
                    z3 = 0;
                    break;
                case 10:
                    z3 = 0;
                    break;
                default:
                    z3 = 1;
                    break;
            }

            // Column parity and the final '0'; with the last two bits of digit 9 and its parity
            // they fill the last byte exactly.
            zbit[0, 10] = z0.ToString() + z1.ToString() + z2.ToString() + z3.ToString();
            zbit[1, 10] = "0";

            zbin = "00000000" + zbit[0, 9][2].ToString() + zbit[0, 9][3].ToString() + zbit[1, 9] + zbit[0, 10][0].ToString() + zbit[0, 10][1].ToString() + zbit[0, 10][2].ToString() + zbit[0, 10][3].ToString() + zbit[1, 10];
            zbin2 = BinToInt(zbin).ToString("X2");
            zhit[2, 3] = zbin2;

            // The three strings become Block_1 to Block_3, eight hex digits each.
            zinv = zhit[0, 0] + zhit[0, 1] + zhit[0, 2] + zhit[0, 3];

            zinv1 = zhit[1, 0] + zhit[1, 1] + zhit[1, 2] + zhit[1, 3];

            zinv2 = zhit[2, 0] + zhit[2, 1] + zhit[2, 2] + zhit[2, 3];
            
            Block_1 = zinv;
            Block_2 = zinv1;
            Block_3 = zinv2;
            Block_4 = "";
            Block_5 = "";


            return zerror;
        }

        /// <summary>
        /// Same CRC, frame and hex steps as the other ISO modes, but Make5557ISOBlock complements
        /// every bit of the frame rows.
        /// </summary>
        private int CalcA5557ToISO()
        {
            int zerror = 0;
            Block_1 = "";
            Block_2 = "";
            Block_3 = "";
            Block_4 = "";
            Block_5 = "";

            // Clearing BinaerIn here only affects later BinaerValue runs; Data_Check_CRC was
            // already built when the properties were set.
            BinaerIn = "";
            BinaerOut = "";

            // Order matters: the CRC table must exist before the frame copies from it, and the
            // frame before it is cut into hex rows.
            SetCRC_CalcBlock();
            SetTH4005MBlock();
            MakeQ5ISOtmpBloecke();

            Make5557ISOBlock();

            // Assigned on the field, not through Active, so the blocks just produced are not
            // cleared.
            fActive = false;

            return zerror;
        }

        /// <summary>
        /// ISO conversion with a fixed Block_1 and the frame rows used unchanged.
        /// </summary>
        private int CalcQ5ToIso()
        {

            int zerror = 0;
            Block_1 = "";
            Block_2 = "";
            Block_3 = "";
            Block_4 = "";
            Block_5 = "";
            BinaerIn = "";
            BinaerOut = "";

            SetCRC_CalcBlock();
            SetTH4005MBlock();
            MakeQ5ISOtmpBloecke();
            MakeQ5ISOBlock();
            

            fActive = false;

            return zerror;
        }

        /// <summary>
        /// ISO conversion with its own fixed Block_1; it is also the first step of the EM4305 and
        /// HitagMue modes.
        /// </summary>
        private int CalcHitagToISO()
        {

            int zerror = 0;
            Block_1 = "";
            Block_2 = "";
            Block_3 = "";
            Block_4 = "";
            Block_5 = "";
            BinaerIn = "";
            BinaerOut = "";

            SetCRC_CalcBlock();
            SetTH4005MBlock();
            MakeQ5ISOtmpBloecke();

            MakeHitagS();

            fActive = false;

            return zerror;
        }

        /// <summary>
        /// Runs the HitagS conversion, reverses the bit order inside each 32-bit block, then
        /// replaces Block_1 with a fixed value, so the reversed first block is discarded.
        /// </summary>
        private int CalcEM4305ToISO()
        {
            int zerror = CalcHitagToISO();
            if (zerror == 0)
            {
                // Example: "80000000" reverses to "00000001".
                Block_1 = GetHexBindatenGedreht(Block_1);
                Block_2 = GetHexBindatenGedreht(Block_2);
                Block_3 = GetHexBindatenGedreht(Block_3);
                Block_4 = GetHexBindatenGedreht(Block_4);
                Block_5 = GetHexBindatenGedreht(Block_5);
                Block_1 = "0002008F";
            }
            return zerror;
        }

        /// <summary>
        /// Same steps as CalcEM4305ToISO, with the same fixed Block_1.
        /// </summary>
        private int CalcHitagMueToISO()
        {
            int zerror = CalcHitagToISO();
            if (zerror == 0)
            {
                Block_1 = GetHexBindatenGedreht(Block_1);
                Block_2 = GetHexBindatenGedreht(Block_2);
                Block_3 = GetHexBindatenGedreht(Block_3);
                Block_4 = GetHexBindatenGedreht(Block_4);
                Block_5 = GetHexBindatenGedreht(Block_5);
                Block_1 = "0002008F";
            }
            return zerror;
        }

        /// <summary>
        /// Turns the first eight hex digits into 32 bits, reverses them and renders eight hex
        /// digits again; shorter input throws and characters after the eighth are ignored.
        /// </summary>
        private string GetHexBindatenGedreht(string data)
        {
            string zback = "";
            string zbin;
            string zbin1 = "";
            string zin = "";
            string zdata = "";

            zin = data.Substring(0, 2);
            zdata = IntToBin(HexToInt(zin), 8);
            zbin = zdata;

            zin = data.Substring(2, 2);
            zdata = IntToBin(HexToInt(zin), 8);
            zbin = zbin + zdata;

            zin = data.Substring(4, 2);
            zdata = IntToBin(HexToInt(zin), 8);
            zbin = zbin + zdata;

            zin = data.Substring(6, 2);
            zdata = IntToBin(HexToInt(zin), 8);
            zbin = zbin + zdata;

            zbin1 = GetInverted(zbin);
            // PadLeft restores the leading zeros that "X2" drops: bits reversed to the value 1
            // come out as "01" and are padded to "00000001".
            zback = BinToHexPDA(zbin1).PadLeft(8, '0');

            return zback;
        }


        /// <summary>
        /// Runs a 16-bit shift-register CRC over Data_Check_CRC, one table row per input bit: 64
        /// data bits followed by 16 zero bits, 80 steps in all.
        /// </summary>
        private void SetCRC_CalcBlock()
        {
            // Its '1' characters at indexes 5 and 12 make columns 6 and 13 take the feedback, in
            // addition to column 1.
            CRC_Calc.C_Polynome = "0000010000001000";
            int zb;
            int zb0;
            int zb1;
            int zspi;

            for (int x = CRC_Calc.C_National.GetLowerBound(0); x <= CRC_Calc.C_National.GetUpperBound(0); x++)
            {
                for (int y = CRC_Calc.C_National.GetLowerBound(1); y <= CRC_Calc.C_National.GetUpperBound(1); y++)
                    CRC_Calc.C_National[x, y] = '0';
            }

            // Each field is fed lowest bit first: steps 1 to 38 read positions 37 down to 0, 39 to
            // 48 read 47 down to 38, 49 reads 48, 50 to 63 read 62 down to 49, and 64 reads 63.
            zspi = 37;

            for (int x = 1; x <= 80; x++)
            {

                // Column 0 keeps the input bit, which SetTH4005MBlock later copies into the frame.
                CRC_Calc.C_National[x, 0] = Data_Check_CRC[zspi];
                zb = Convert.ToInt32(CRC_Calc.C_National[x, 0].ToString());
                zb0 = Convert.ToInt32(CRC_Calc.C_National[x - 1, 16].ToString());
                // Adding two bits and testing for 1 is an XOR: the new input bit meets the
                // previous register's column 16, the feedback bit.
                zb1 = zb + zb0;

                if (zb1 == 1)
                {
                    CRC_Calc.C_National[x, 1] = '1';
                }
                else
                {
                    CRC_Calc.C_National[x, 1] = '0';
                }

                for (int y = 2; y <= 16; y++)
                {
                    // Tap columns take the previous column y-1 XOR the feedback; all other columns
                    // just shift one place along.
                    if (CRC_Calc.C_Polynome[y - 1] == '1')
                    {

                        zb = Convert.ToInt32(CRC_Calc.C_National[x - 1, 16].ToString());
                        zb0 = Convert.ToInt32(CRC_Calc.C_National[x - 1, (y - 1)].ToString());
                        zb1 = zb + zb0;

                        if (zb1 == 1)
                        {
                            CRC_Calc.C_National[x, y] = '1';
                        }
                        else
                        {
                            CRC_Calc.C_National[x, y] = '0';
                        }
                    }
                    else
                    {
                        CRC_Calc.C_National[x, y] = CRC_Calc.C_National[x - 1, (y - 1)];
                    }
                }
              
                // Counting down walks the current field from its last position toward its first.
                zspi = zspi - 1;

                // When a field has been read down to its first position, the index jumps to the
                // last position of the next field; after step 38 it moves from 0 to 47.
                switch (x)
                {
                    case 38:
                        zspi = 47;
                        break;
                    case 48:
                        zspi = 48;
                        break;
                    case 49:
                        zspi = 62;
                        break;
                    case 63:
                        zspi = 63;
                        break;
                    case 64:
                        zspi = 37;
                        // Zeroing the data makes steps 65 to 80 shift in 16 zero bits; it also
                        // means a second conversion without a fresh property assignment runs on
                        // all-zero data.
                        Data_Check_CRC = "0000000000000000000000000000000000000000000000000000000000000000";
                        break;
                }
            }

        }

        /// <summary>
        /// Builds the 128-bit frame: ten '0' and one '1' as header, the 64 data bits in eight
        /// groups of 8, the 16 CRC bits in two groups of 8, and three groups of eight '0', each
        /// group followed by a '1' (11 + 13 × 9 = 128).
        /// </summary>
        private void SetTH4005MBlock()
        {
            for (int x = H4005.GetLowerBound(0); x <= H4005.GetLowerBound(0); x++)
            {
                for (int y = H4005.GetLowerBound(1); y <= H4005.GetLowerBound(1); y++)
                    H4005[x, y] = '0';
            }

            // Every cell of the frame is assigned below, so the result does not depend on earlier
            // content.
            H4005[0, 0] = '0';  // Kontrollbit kommt am Ende der Übertragung
            H4005[0, 1] = '0';
            H4005[0, 2] = '0';
            H4005[0, 3] = '0';
            H4005[0, 4] = '0';
            H4005[0, 5] = '0';
            H4005[0, 6] = '0';
            H4005[0, 7] = '0';
            H4005[0, 8] = '0';
            H4005[0, 9] = '0';
            H4005[0, 10] = '1';
            // Data bits come from column 0 of rows 1 to 64, in the order the CRC consumed them.
            H4005[0, 11] = CRC_Calc.C_National[1, 0];
            H4005[0, 12] = CRC_Calc.C_National[2, 0];
            H4005[0, 13] = CRC_Calc.C_National[3, 0];
            H4005[0, 14] = CRC_Calc.C_National[4, 0];
            H4005[0, 15] = CRC_Calc.C_National[5, 0];

            H4005[1, 0] = CRC_Calc.C_National[6, 0];
            H4005[1, 1] = CRC_Calc.C_National[7, 0];
            H4005[1, 2] = CRC_Calc.C_National[8, 0];
            // Separator '1' after every eight bits.
            H4005[1, 3] = '1';

            H4005[1, 4] = CRC_Calc.C_National[9, 0];
            H4005[1, 5] = CRC_Calc.C_National[10, 0];
            H4005[1, 6] = CRC_Calc.C_National[11, 0];
            H4005[1, 7] = CRC_Calc.C_National[12, 0];
            H4005[1, 8] = CRC_Calc.C_National[13, 0];
            H4005[1, 9] = CRC_Calc.C_National[14, 0];
            H4005[1, 10] = CRC_Calc.C_National[15, 0];
            H4005[1, 11] = CRC_Calc.C_National[16, 0];
            H4005[1, 12] = '1';

            H4005[1, 13] = CRC_Calc.C_National[17, 0];
            H4005[1, 14] = CRC_Calc.C_National[18, 0];
            H4005[1, 15] = CRC_Calc.C_National[19, 0];

            H4005[2, 0] = CRC_Calc.C_National[20, 0];
            H4005[2, 1] = CRC_Calc.C_National[21, 0];
            H4005[2, 2] = CRC_Calc.C_National[22, 0];
            H4005[2, 3] = CRC_Calc.C_National[23, 0];
            H4005[2, 4] = CRC_Calc.C_National[24, 0];
            H4005[2, 5] = '1';

            H4005[2, 6] = CRC_Calc.C_National[25, 0];
            H4005[2, 7] = CRC_Calc.C_National[26, 0];
            H4005[2, 8] = CRC_Calc.C_National[27, 0];
            H4005[2, 9] = CRC_Calc.C_National[28, 0];
            H4005[2, 10] = CRC_Calc.C_National[29, 0];
            H4005[2, 11] = CRC_Calc.C_National[30, 0];
            H4005[2, 12] = CRC_Calc.C_National[31, 0];
            H4005[2, 13] = CRC_Calc.C_National[32, 0];
            H4005[2, 14] = '1';

            H4005[2, 15] = CRC_Calc.C_National[33, 0];

            H4005[3, 0] = CRC_Calc.C_National[34, 0];
            H4005[3, 1] = CRC_Calc.C_National[35, 0];
            H4005[3, 2] = CRC_Calc.C_National[36, 0];
            H4005[3, 3] = CRC_Calc.C_National[37, 0];
            H4005[3, 4] = CRC_Calc.C_National[38, 0];
            H4005[3, 5] = CRC_Calc.C_National[39, 0];
            H4005[3, 6] = CRC_Calc.C_National[40, 0];
            H4005[3, 7] = '1';

            H4005[3, 8] = CRC_Calc.C_National[41, 0];
            H4005[3, 9] = CRC_Calc.C_National[42, 0];
            H4005[3, 10] = CRC_Calc.C_National[43, 0];
            H4005[3, 11] = CRC_Calc.C_National[44, 0];
            H4005[3, 12] = CRC_Calc.C_National[45, 0];
            H4005[3, 13] = CRC_Calc.C_National[46, 0];
            H4005[3, 14] = CRC_Calc.C_National[47, 0];
            H4005[3, 15] = CRC_Calc.C_National[48, 0];

            // Separator closing the sixth data group, which spans rows 3 and 4.
            H4005[4, 0] = '1';

            H4005[4, 1] = CRC_Calc.C_National[49, 0];
            H4005[4, 2] = CRC_Calc.C_National[50, 0];
            H4005[4, 3] = CRC_Calc.C_National[51, 0];
            H4005[4, 4] = CRC_Calc.C_National[52, 0];
            H4005[4, 5] = CRC_Calc.C_National[53, 0];
            H4005[4, 6] = CRC_Calc.C_National[54, 0];
            H4005[4, 7] = CRC_Calc.C_National[55, 0];
            H4005[4, 8] = CRC_Calc.C_National[56, 0];
            H4005[4, 9] = '1';

            H4005[4, 10] = CRC_Calc.C_National[57, 0];
            H4005[4, 11] = CRC_Calc.C_National[58, 0];
            H4005[4, 12] = CRC_Calc.C_National[59, 0];
            H4005[4, 13] = CRC_Calc.C_National[60, 0];
            H4005[4, 14] = CRC_Calc.C_National[61, 0];
            H4005[4, 15] = CRC_Calc.C_National[62, 0];

            H4005[5, 0] = CRC_Calc.C_National[63, 0];
            H4005[5, 1] = CRC_Calc.C_National[64, 0];
            H4005[5, 2] = '1';

            // The CRC is written from register column 16 down to column 1.
            H4005[5, 3] = CRC_Calc.C_National[80, 16];
            H4005[5, 4] = CRC_Calc.C_National[80, 15];
            H4005[5, 5] = CRC_Calc.C_National[80, 14];
            H4005[5, 6] = CRC_Calc.C_National[80, 13];
            H4005[5, 7] = CRC_Calc.C_National[80, 12];
            H4005[5, 8] = CRC_Calc.C_National[80, 11];
            H4005[5, 9] = CRC_Calc.C_National[80, 10];
            H4005[5, 10] = CRC_Calc.C_National[80, 9];
            H4005[5, 11] = '1';

            H4005[5, 12] = CRC_Calc.C_National[80, 8];
            H4005[5, 13] = CRC_Calc.C_National[80, 7];
            H4005[5, 14] = CRC_Calc.C_National[80, 6];
            H4005[5, 15] = CRC_Calc.C_National[80, 5];

            H4005[6, 0] = CRC_Calc.C_National[80, 4];
            H4005[6, 1] = CRC_Calc.C_National[80, 3];
            H4005[6, 2] = CRC_Calc.C_National[80, 2];
            H4005[6, 3] = CRC_Calc.C_National[80, 1];
            H4005[6, 4] = '1';

            // Three trailing groups of eight '0', each still followed by a '1'.
            H4005[6, 5] = '0';
            H4005[6, 6] = '0';
            H4005[6, 7] = '0';
            H4005[6, 8] = '0';
            H4005[6, 9] = '0';
            H4005[6, 10] = '0';
            H4005[6, 11] = '0';
            H4005[6, 12] = '0';
            H4005[6, 13] = '1';

            H4005[6, 14] = '0';
            H4005[6, 15] = '0';

            H4005[7, 0] = '0';
            H4005[7, 1] = '0';
            H4005[7, 2] = '0';
            H4005[7, 3] = '0';
            H4005[7, 4] = '0';
            H4005[7, 5] = '0';
            H4005[7, 6] = '1';
            H4005[7, 7] = '0';
            H4005[7, 8] = '0';
            H4005[7, 9] = '0';
            H4005[7, 10] = '0';
            H4005[7, 11] = '0';
            H4005[7, 12] = '0';
            H4005[7, 13] = '0';
            H4005[7, 14] = '0';
            H4005[7, 15] = '1';

        }

        /// <summary>
        /// Cuts each 16-bit frame row into four nibbles and writes one hex digit per nibble, so
        /// each EBlock has four digits. Row 0 with its five data bits all zero is
        /// "0000000000100000", giving "0020".
        /// </summary>
        private void MakeQ5ISOtmpBloecke()
        {
            string zhit = "0000";
            string zhit0 = "0000";
            string zhit1 = "0000";
            string zhit2 = "0000";

            // BinToHex4PDA uses "X" without padding, but a 4-bit value always gives one digit, 0
            // to F.
            zhit = BinToHex4PDA(H4005[0, 0].ToString() + H4005[0, 1].ToString() + H4005[0, 2].ToString() + H4005[0, 3].ToString());
            zhit0 = BinToHex4PDA(H4005[0, 4].ToString() + H4005[0, 5].ToString() + H4005[0, 6].ToString() + H4005[0, 7].ToString());
            zhit1 = BinToHex4PDA(H4005[0, 8].ToString() + H4005[0, 9].ToString() + H4005[0, 10].ToString() + H4005[0, 11].ToString());
            zhit2 = BinToHex4PDA(H4005[0, 12].ToString() + H4005[0, 13].ToString() + H4005[0, 14].ToString() + H4005[0, 15].ToString());
            string zblock1 = zhit + zhit0 + zhit1 + zhit2;

            zhit = BinToHex4PDA(H4005[1, 0].ToString() + H4005[1, 1].ToString() + H4005[1, 2].ToString() + H4005[1, 3].ToString());
            zhit0 = BinToHex4PDA(H4005[1, 4].ToString() + H4005[1, 5].ToString() + H4005[1, 6].ToString() + H4005[1, 7].ToString());
            zhit1 = BinToHex4PDA(H4005[1, 8].ToString() + H4005[1, 9].ToString() + H4005[1, 10].ToString() + H4005[1, 11].ToString());
            zhit2 = BinToHex4PDA(H4005[1, 12].ToString() + H4005[1, 13].ToString() + H4005[1, 14].ToString() + H4005[1, 15].ToString());
            string zblock2 = zhit + zhit0 + zhit1 + zhit2;

            zhit = BinToHex4PDA(H4005[2, 0].ToString() + H4005[2, 1].ToString() + H4005[2, 2].ToString() + H4005[2, 3].ToString());
            zhit0 = BinToHex4PDA(H4005[2, 4].ToString() + H4005[2, 5].ToString() + H4005[2, 6].ToString() + H4005[2, 7].ToString());
            zhit1 = BinToHex4PDA(H4005[2, 8].ToString() + H4005[2, 9].ToString() + H4005[2, 10].ToString() + H4005[2, 11].ToString());
            zhit2 = BinToHex4PDA(H4005[2, 12].ToString() + H4005[2, 13].ToString() + H4005[2, 14].ToString() + H4005[2, 15].ToString());
            string zblock3 = zhit + zhit0 + zhit1 + zhit2;

            zhit = BinToHex4PDA(H4005[3, 0].ToString() + H4005[3, 1].ToString() + H4005[3, 2].ToString() + H4005[3, 3].ToString());
            zhit0 = BinToHex4PDA(H4005[3, 4].ToString() + H4005[3, 5].ToString() + H4005[3, 6].ToString() + H4005[3, 7].ToString());
            zhit1 = BinToHex4PDA(H4005[3, 8].ToString() + H4005[3, 9].ToString() + H4005[3, 10].ToString() + H4005[3, 11].ToString());
            zhit2 = BinToHex4PDA(H4005[3, 12].ToString() + H4005[3, 13].ToString() + H4005[3, 14].ToString() + H4005[3, 15].ToString());
            string zblock4 = zhit + zhit0 + zhit1 + zhit2;

            zhit = BinToHex4PDA(H4005[4, 0].ToString() + H4005[4, 1].ToString() + H4005[4, 2].ToString() + H4005[4, 3].ToString());
            zhit0 = BinToHex4PDA(H4005[4, 4].ToString() + H4005[4, 5].ToString() + H4005[4, 6].ToString() + H4005[4, 7].ToString());
            zhit1 = BinToHex4PDA(H4005[4, 8].ToString() + H4005[4, 9].ToString() + H4005[4, 10].ToString() + H4005[4, 11].ToString());
            zhit2 = BinToHex4PDA(H4005[4, 12].ToString() + H4005[4, 13].ToString() + H4005[4, 14].ToString() + H4005[4, 15].ToString());
            string zblock5 = zhit + zhit0 + zhit1 + zhit2;

            zhit = BinToHex4PDA(H4005[5, 0].ToString() + H4005[5, 1].ToString() + H4005[5, 2].ToString() + H4005[5, 3].ToString());
            zhit0 = BinToHex4PDA(H4005[5, 4].ToString() + H4005[5, 5].ToString() + H4005[5, 6].ToString() + H4005[5, 7].ToString());
            zhit1 = BinToHex4PDA(H4005[5, 8].ToString() + H4005[5, 9].ToString() + H4005[5, 10].ToString() + H4005[5, 11].ToString());
            zhit2 = BinToHex4PDA(H4005[5, 12].ToString() + H4005[5, 13].ToString() + H4005[5, 14].ToString() + H4005[5, 15].ToString());
            string zblock6 = zhit + zhit0 + zhit1 + zhit2;

            zhit = BinToHex4PDA(H4005[6, 0].ToString() + H4005[6, 1].ToString() + H4005[6, 2].ToString() + H4005[6, 3].ToString());
            zhit0 = BinToHex4PDA(H4005[6, 4].ToString() + H4005[6, 5].ToString() + H4005[6, 6].ToString() + H4005[6, 7].ToString());
            zhit1 = BinToHex4PDA(H4005[6, 8].ToString() + H4005[6, 9].ToString() + H4005[6, 10].ToString() + H4005[6, 11].ToString());
            zhit2 = BinToHex4PDA(H4005[6, 12].ToString() + H4005[6, 13].ToString() + H4005[6, 14].ToString() + H4005[6, 15].ToString());
            string zblock7 = zhit + zhit0 + zhit1 + zhit2;

            zhit = BinToHex4PDA(H4005[7, 0].ToString() + H4005[7, 1].ToString() + H4005[7, 2].ToString() + H4005[7, 3].ToString());
            zhit0 = BinToHex4PDA(H4005[7, 4].ToString() + H4005[7, 5].ToString() + H4005[7, 6].ToString() + H4005[7, 7].ToString());
            zhit1 = BinToHex4PDA(H4005[7, 8].ToString() + H4005[7, 9].ToString() + H4005[7, 10].ToString() + H4005[7, 11].ToString());
            zhit2 = BinToHex4PDA(H4005[7, 12].ToString() + H4005[7, 13].ToString() + H4005[7, 14].ToString() + H4005[7, 15].ToString());
            string zblock8 = zhit + zhit0 + zhit1 + zhit2;

            // Stored in fields so the block builders below can pair or transform them.
            EBlock1 = zblock1;
            EBlock2 = zblock2;
            EBlock3 = zblock3;
            EBlock4 = zblock4;
            EBlock5 = zblock5;
            EBlock6 = zblock6;
            EBlock7 = zblock7;
            EBlock8 = zblock8;
        }

        private void MakeQ5ISOBlock()
        {

            // Block_2 to Block_5 each hold two frame rows, 32 bits as eight hex digits; Block_1 is
            // fixed for this mode.
            Block_1 = "6000F0E8";
            Block_2 = EBlock1 + EBlock2;
            Block_3 = EBlock3 + EBlock4;
            Block_4 = EBlock5 + EBlock6;
            Block_5 = EBlock7 + EBlock8;

        }

        private void MakeHitagS()
        {

            // Same layout as MakeQ5ISOBlock with a different fixed Block_1.
            Block_1 = "CA4800AA";
            Block_2 = EBlock1 + EBlock2;
            Block_3 = EBlock3 + EBlock4;
            Block_4 = EBlock5 + EBlock6;
            Block_5 = EBlock7 + EBlock8;

        }

        private void Make5557ISOBlock()
        {

            Block_1 = "60090080";

            // Complements every bit of each row, with "X4" keeping four digits: "0020" is
            // 0000000000100000, complemented 1111111111011111, giving "FFDF".
            EBlock1 = BinToHex4PDA4Digits(GetBinaerInvert(IntToBin(HexToInt(EBlock1), 16)));
            EBlock2 = BinToHex4PDA4Digits(GetBinaerInvert(IntToBin(HexToInt(EBlock2), 16)));
            EBlock3 = BinToHex4PDA4Digits(GetBinaerInvert(IntToBin(HexToInt(EBlock3), 16)));
            EBlock4 = BinToHex4PDA4Digits(GetBinaerInvert(IntToBin(HexToInt(EBlock4), 16)));
            EBlock5 = BinToHex4PDA4Digits(GetBinaerInvert(IntToBin(HexToInt(EBlock5), 16)));
            EBlock6 = BinToHex4PDA4Digits(GetBinaerInvert(IntToBin(HexToInt(EBlock6), 16)));
            EBlock7 = BinToHex4PDA4Digits(GetBinaerInvert(IntToBin(HexToInt(EBlock7), 16)));
            EBlock8 = BinToHex4PDA4Digits(GetBinaerInvert(IntToBin(HexToInt(EBlock8), 16)));

            Block_2 = EBlock1 + EBlock2;
            Block_3 = EBlock3 + EBlock4;
            Block_4 = EBlock5 + EBlock6;
            Block_5 = EBlock7 + EBlock8;
        }

        /// <summary>
        /// Runs the HitagToUnique encoding and then replaces only Block_1 with a fixed value;
        /// Block_2 and Block_3 are kept.
        /// </summary>
        private int CalcHitag2ToUnique()
        {
            int zerror = CalcHitagToUnique();
            if ( zerror == 0 )
            {
                Block_1 = "02123456";
            }
            return zerror;
        }

        /// <summary>
        /// Same digit, parity and packing steps as CalcQ5ToUnique; only the fixed first block
        /// differs.
        /// </summary>
        private int CalcHitagToUnique()
        {
            int zerror = 0;
            string[,] zbit = new string[2, 11];
            string[,] zhit = new string[3, 4];

            int z;
            int z0;
            int z1;
            int z2;
            int z3;

            string zinv = "00000000";
            string zinv1 = "00000000";
            string zinv2 = "00000000";

            string zbin;
            string zbin1;
            string zbin2;

            // clear Arrays
            for (int x = 0; x <= 1; x++)
            {
                for (int y = 0; y <= 10; y++)
                {
                    zbit[x, y] = "0000";
                }
            }
            for (int x = 0; x <= 2; x++)
            {
                for (int y = 0; y <= 3; y++)
                {
                    zhit[x, y] = "00";
                }
            }

            // Reads the first ten UniqueNr characters; fewer than ten or a non-hex character
            // throws here.
            for (int i = 0; i <= 9; i++)
            {
                String zdigit = UniqueNr[i].ToString();
                int zdigitValue = HexToInt(zdigit);
                String zdigitBin = IntToBin(zdigitValue, 16);
                zbit[0, i] = zdigitBin.Substring(12, 4);

                zbin = zbit[0, i];
                z = 0;
                for (int x = 0; x <= 3; x++)
                {
                    z = z + Convert.ToInt32(zbin[x].ToString());
                }

                switch (z)
                {
                    case 1:
                        zbit[1, i] = "1";
                        break;
                    case 2:
                        zbit[1, i] = "0";
                        break;
                    case 3:
                        zbit[1, i] = "1";
                        break;
                    default:
                        zbit[1, i] = "0";
                        break;
                }
            }

            // Fixed first block for this mode; everything after it matches the Q5 variant.
            zhit[0, 0] = "CA";
            zhit[0, 1] = "24";
            zhit[0, 2] = "00";
            zhit[0, 3] = "AA";

            zhit[1, 0] = "FF";

            zbin = "000000001" + zbit[0, 0][0].ToString() + zbit[0, 0][1].ToString() + zbit[0, 0][2].ToString() + zbit[0, 0][3].ToString() + zbit[1, 0] + zbit[0, 1][0].ToString() + zbit[0, 1][1].ToString();

            zbin2 = BinToInt(zbin).ToString("X2");
            zhit[1, 1] = zbin2;

            zbin = "00000000" + zbit[0, 1][2].ToString() + zbit[0, 1][3].ToString() + zbit[1, 1] + zbit[0, 2][0].ToString() + zbit[0, 2][1].ToString() + zbit[0, 2][2].ToString() + zbit[0, 2][3].ToString() + zbit[1, 2];
            zbin2 = BinToInt(zbin).ToString("X2");
            zhit[1, 2] = zbin2;

            zbin = "00000000" + zbit[0, 3][0].ToString() + zbit[0, 3][1].ToString() + zbit[0, 3][2].ToString() + zbit[0, 3][3].ToString() + zbit[1, 3] + zbit[0, 4][0].ToString() + zbit[0, 4][1].ToString() + zbit[0, 4][2].ToString();
            zbin2 = BinToInt(zbin).ToString("X2");
            zhit[1, 3] = zbin2;

            zbin = "00000000" + zbit[0, 4][3].ToString() + zbit[1, 4] + zbit[0, 5][0].ToString() + zbit[0, 5][1].ToString() + zbit[0, 5][2].ToString() + zbit[0, 5][3].ToString() + zbit[1, 5] + zbit[0, 6][0].ToString();
            zbin2 = BinToInt(zbin).ToString("X2");
            zhit[2, 0] = zbin2;

            zbin = "00000000" + zbit[0, 6][1].ToString() + zbit[0, 6][2].ToString() + zbit[0, 6][3].ToString() + zbit[1, 6] + zbit[0, 7][0].ToString() + zbit[0, 7][1].ToString() + zbit[0, 7][2].ToString() + zbit[0, 7][3].ToString();
            zbin2 = BinToInt(zbin).ToString("X2");
            zhit[2, 1] = zbin2;

            zbin = "00000000" + zbit[1, 7] + zbit[0, 8][0].ToString() + zbit[0, 8][1].ToString() + zbit[0, 8][2].ToString() + zbit[0, 8][3].ToString() + zbit[1, 8] + zbit[0, 9][0].ToString() + zbit[0, 9][1].ToString();
            zbin2 = BinToInt(zbin).ToString("X2");
            zhit[2, 2] = zbin2;


            z0 = 0;
            z1 = 0;
            z2 = 0;
            z3 = 0;

            for (int x = 0; x <= 9; x++)
            {
                z0 = z0 + Convert.ToInt32(zbit[0, x][0].ToString());
            }
            for (int x = 0; x <= 9; x++)
            {
                z1 = z1 + Convert.ToInt32(zbit[0, x][1].ToString());
            }
            for (int x = 0; x <= 9; x++)
            {
                z2 = z2 + Convert.ToInt32(zbit[0, x][2].ToString());
            }
            for (int x = 0; x <= 9; x++)
            {
                z3 = z3 + Convert.ToInt32(zbit[0, x][3].ToString());
            }
            switch (z0)
            {
                case 0:
                    z0 = 0;
                    break;
                case 2:
                    z0 = 0;
                    break;
                case 4:
                    z0 = 0;
                    break;
                case 6:
                    z0 = 0;
                    break;
                case 8:
                    z0 = 0;
                    break;
                case 10:
                    z0 = 0;
                    break;
                default:
                    z0 = 1;
                    break;

            }
            switch (z1)
            {
                case 0:
                    z1 = 0;
                    break;
                case 2:
                    z1 = 0;
                    break;
                case 4:
                    z1 = 0;
                    break;
                case 6:
                    z1 = 0;
                    break;
                case 8:
                    z1 = 0;
                    break;
                case 10:
                    z1 = 0;
                    break;
                default:
                    z1 = 1;
                    break;

            }
            switch (z2)
            {
                case 0:
                    z2 = 0;
                    break;
                case 2:
                    z2 = 0;
                    break;
                case 4:
                    z2 = 0;
                    break;
                case 6:
                    z2 = 0;
                    break;
                case 8:
                    z2 = 0;
                    break;
                case 10:
                    z2 = 0;
                    break;
                default:
                    z2 = 1;
                    break;

            }
            switch (z3)
            {
                case 0:
                    z3 = 0;
                    break;
                case 2:
                    z3 = 0;
                    break;
                case 4:
                    z3 = 0;
                    break;
                case 6:
                    z3 = 0;
                    break;
                case 8:
                    z3 = 0;
                    break;
                case 10:
                    z3 = 0;
                    break;
                default:
                    z3 = 1;
                    break;
            }

            // Column parity plus the final '0', as in the Q5 variant.
            zbit[0, 10] = z0.ToString() + z1.ToString() + z2.ToString() + z3.ToString();
            zbit[1, 10] = "0";

            zbin = "00000000" + zbit[0, 9][2].ToString() + zbit[0, 9][3].ToString() + zbit[1, 9] + zbit[0, 10][0].ToString() + zbit[0, 10][1].ToString() + zbit[0, 10][2].ToString() + zbit[0, 10][3].ToString() + zbit[1, 10];
            zbin2 = BinToInt(zbin).ToString("X2");
            zhit[2, 3] = zbin2;

            zinv = zhit[0, 0] + zhit[0, 1] + zhit[0, 2] + zhit[0, 3];

            zinv1 = zhit[1, 0] + zhit[1, 1] + zhit[1, 2] + zhit[1, 3];

            zinv2 = zhit[2, 0] + zhit[2, 1] + zhit[2, 2] + zhit[2, 3];

            Block_1 = zinv;
            Block_2 = zinv1;
            Block_3 = zinv2;
            Block_4 = "";
            Block_5 = "";


            return zerror;
        }

        /// <summary>
        /// Same encoding as CalcQ5ToUnique with another fixed first block.
        /// </summary>
        private int CalcA5557ToUnique()
        {
            int zerror = 0;
            string[,] zbit = new string[2, 11];
            string[,] zhit = new string[3, 4];

            int z;
            int z0;
            int z1;
            int z2;
            int z3;

            string zinv = "00000000";
            string zinv1 = "00000000";
            string zinv2 = "00000000";

            string zbin;
            string zbin1;
            string zbin2;

            // clear Arrays
            for (int x = 0; x <= 1; x++)
            {
                for (int y = 0; y <= 10; y++)
                {
                    zbit[x, y] = "0000";
                }
            }
            for (int x = 0; x <= 2; x++)
            {
                for (int y = 0; y <= 3; y++)
                {
                    zhit[x, y] = "00";
                }
            }

            // Same digit-to-bits and parity loop as the Q5 variant, with the same input
            // requirements.
            for (int i = 0; i <= 9; i++)
            {
                String zdigit = UniqueNr[i].ToString();
                int zdigitValue = HexToInt(zdigit);
                String zdigitBin = IntToBin(zdigitValue, 16);
                zbit[0, i] = zdigitBin.Substring(12, 4);

                zbin = zbit[0, i];
                z = 0;
                for (int x = 0; x <= 3; x++)
                {
                    z = z + Convert.ToInt32(zbin[x].ToString());
                }

                switch (z)
                {
                    case 1:
                        zbit[1, i] = "1";
                        break;
                    case 2:
                        zbit[1, i] = "0";
                        break;
                    case 3:
                        zbit[1, i] = "1";
                        break;
                    default:
                        zbit[1, i] = "0";
                        break;
                }
            }

            // Fixed first block for this mode.
            zhit[0, 0] = "60";
            zhit[0, 1] = "14";
            zhit[0, 2] = "80";
            zhit[0, 3] = "40";

            zhit[1, 0] = "FF";

            zbin = "000000001" + zbit[0, 0][0].ToString() + zbit[0, 0][1].ToString() + zbit[0, 0][2].ToString() + zbit[0, 0][3].ToString() + zbit[1, 0] + zbit[0, 1][0].ToString() + zbit[0, 1][1].ToString();

            zbin2 = BinToInt(zbin).ToString("X2");
            zhit[1, 1] = zbin2;

            zbin = "00000000" + zbit[0, 1][2].ToString() + zbit[0, 1][3].ToString() + zbit[1, 1] + zbit[0, 2][0].ToString() + zbit[0, 2][1].ToString() + zbit[0, 2][2].ToString() + zbit[0, 2][3].ToString() + zbit[1, 2];
            zbin2 = BinToInt(zbin).ToString("X2");
            zhit[1, 2] = zbin2;

            zbin = "00000000" + zbit[0, 3][0].ToString() + zbit[0, 3][1].ToString() + zbit[0, 3][2].ToString() + zbit[0, 3][3].ToString() + zbit[1, 3] + zbit[0, 4][0].ToString() + zbit[0, 4][1].ToString() + zbit[0, 4][2].ToString();
            zbin2 = BinToInt(zbin).ToString("X2");
            zhit[1, 3] = zbin2;

            zbin = "00000000" + zbit[0, 4][3].ToString() + zbit[1, 4] + zbit[0, 5][0].ToString() + zbit[0, 5][1].ToString() + zbit[0, 5][2].ToString() + zbit[0, 5][3].ToString() + zbit[1, 5] + zbit[0, 6][0].ToString();
            zbin2 = BinToInt(zbin).ToString("X2");
            zhit[2, 0] = zbin2;

            zbin = "00000000" + zbit[0, 6][1].ToString() + zbit[0, 6][2].ToString() + zbit[0, 6][3].ToString() + zbit[1, 6] + zbit[0, 7][0].ToString() + zbit[0, 7][1].ToString() + zbit[0, 7][2].ToString() + zbit[0, 7][3].ToString();
            zbin2 = BinToInt(zbin).ToString("X2");
            zhit[2, 1] = zbin2;

            zbin = "00000000" + zbit[1, 7] + zbit[0, 8][0].ToString() + zbit[0, 8][1].ToString() + zbit[0, 8][2].ToString() + zbit[0, 8][3].ToString() + zbit[1, 8] + zbit[0, 9][0].ToString() + zbit[0, 9][1].ToString();
            zbin2 = BinToInt(zbin).ToString("X2");
            zhit[2, 2] = zbin2;


            z0 = 0;
            z1 = 0;
            z2 = 0;
            z3 = 0;

            for (int x = 0; x <= 9; x++)
            {
                z0 = z0 + Convert.ToInt32(zbit[0, x][0].ToString());
            }
            for (int x = 0; x <= 9; x++)
            {
                z1 = z1 + Convert.ToInt32(zbit[0, x][1].ToString());
            }
            for (int x = 0; x <= 9; x++)
            {
                z2 = z2 + Convert.ToInt32(zbit[0, x][2].ToString());
            }
            for (int x = 0; x <= 9; x++)
            {
                z3 = z3 + Convert.ToInt32(zbit[0, x][3].ToString());
            }
            switch (z0)
            {
                case 0:
                    z0 = 0;
                    break;
                case 2:
                    z0 = 0;
                    break;
                case 4:
                    z0 = 0;
                    break;
                case 6:
                    z0 = 0;
                    break;
                case 8:
                    z0 = 0;
                    break;
                case 10:
                    z0 = 0;
                    break;
                default:
                    z0 = 1;
                    break;

            }
            switch (z1)
            {
                case 0:
                    z1 = 0;
                    break;
                case 2:
                    z1 = 0;
                    break;
                case 4:
                    z1 = 0;
                    break;
                case 6:
                    z1 = 0;
                    break;
                case 8:
                    z1 = 0;
                    break;
                case 10:
                    z1 = 0;
                    break;
                default:
                    z1 = 1;
                    break;

            }
            switch (z2)
            {
                case 0:
                    z2 = 0;
                    break;
                case 2:
                    z2 = 0;
                    break;
                case 4:
                    z2 = 0;
                    break;
                case 6:
                    z2 = 0;
                    break;
                case 8:
                    z2 = 0;
                    break;
                case 10:
                    z2 = 0;
                    break;
                default:
                    z2 = 1;
                    break;

            }
            switch (z3)
            {
                case 0:
                    z3 = 0;
                    break;
                case 2:
                    z3 = 0;
                    break;
                case 4:
                    z3 = 0;
                    break;
                case 6:
                    z3 = 0;
                    break;
                case 8:
                    z3 = 0;
                    break;
                case 10:
                    z3 = 0;
                    break;
                default:
                    z3 = 1;
                    break;
            }

            zbit[0, 10] = z0.ToString() + z1.ToString() + z2.ToString() + z3.ToString();
            zbit[1, 10] = "0";

            zbin = "00000000" + zbit[0, 9][2].ToString() + zbit[0, 9][3].ToString() + zbit[1, 9] + zbit[0, 10][0].ToString() + zbit[0, 10][1].ToString() + zbit[0, 10][2].ToString() + zbit[0, 10][3].ToString() + zbit[1, 10];
            zbin2 = BinToInt(zbin).ToString("X2");
            zhit[2, 3] = zbin2;

            zinv = zhit[0, 0] + zhit[0, 1] + zhit[0, 2] + zhit[0, 3];

            zinv1 = zhit[1, 0] + zhit[1, 1] + zhit[1, 2] + zhit[1, 3];

            zinv2 = zhit[2, 0] + zhit[2, 1] + zhit[2, 2] + zhit[2, 3];

            Block_1 = zinv;
            Block_2 = zinv1;
            Block_3 = zinv2;
            Block_4 = "";
            Block_5 = "";


            return zerror;
        }

        // Coding and Etc.
        private  byte[] ASCIIToByteArray(String str)
        {
            // ASCIIEncoding replaces each character outside 0 to 127 with '?'.
            System.Text.ASCIIEncoding converter = new System.Text.ASCIIEncoding();
            return converter.GetBytes(str);
        }

        /// <summary>
        /// Decodes the whole array; bytes above 127 become '?'.
        /// </summary>
        public String ByteArrayToASCII(byte[] arr)
        {
            System.Text.ASCIIEncoding converter = new System.Text.ASCIIEncoding();
            return converter.GetString(arr, 0, arr.Length);
        }

        /// <summary>
        /// Overwrites each element with an empty string in place; the array keeps its length.
        /// </summary>
        public void ClearStringArray(ref string[] src)
        {
            for (int i = src.GetLowerBound(0); i <= src.GetUpperBound(0); i++)
            {
                src[i] = "";
            }
        }

        /// <summary>
        /// new char() is '\0', so each element becomes the null character.
        /// </summary>
        public void ClearCharArray(ref char[] src)
        {
            for (int i = src.GetLowerBound(0); i <= src.GetUpperBound(0); i++)
            {
                src[i] = new char();
            }
        }

        public void ClearByteArray(ref byte[] src)
        {
            for (int i = src.GetLowerBound(0); i <= src.GetUpperBound(0); i++)
            {
                src[i] = 0;
            }
        }

        /// <summary>
        /// Reverses character order: "0011" gives "1100"; the ISO helpers use it to flip bit order.
        /// </summary>
        public String GetInverted(string Data)
        {
            string zback = String.Empty;
            for (int x = Data.Length - 1; x >= 0; x += -1)
            {
                zback = zback + Data[x].ToString();
            }
            return zback;
        }

        /// <summary>
        /// Both bounds are inclusive: BStart 0 and BStop 1 over {0x0A, 0xFF} give "0AFF".
        /// </summary>
        public String GetByteDataBufferToHex(byte[] Src, int BStart, int BStop)
        {
            String zback = String.Empty;
            for (int i = BStart; i <= BStop; i++)
            {
                zback = zback + Src[i].ToString("X2");
            }
            return zback;
        }

        /// <summary>
        /// Same inclusive range read from BStop down: the same input gives "FF0A".
        /// </summary>
        public String GetByteDataBufferToHexInverted(byte[] Src, int BStart, int BStop)
        {
            String zback = String.Empty;

            for (int i = BStop; i >= BStart; i += -1)
            {
                zback = zback + Src[i].ToString("X2");
            }

            return zback;
        }

        /// <summary>
        /// Reads the first DataLen bytes; DataLen 0 gives an empty string.
        /// </summary>
        public String GetByteBufferToHex(byte[] Src, int DataLen)
        {
            String zback = String.Empty;
            for (int i = 0; i <= DataLen - 1; i++)
            {
                zback = zback + Src[i].ToString("X2");
            }
            return zback;
        }

        /// <summary>
        /// Each character's code as at least two hex digits: "A" gives "41"; codes above 0xFF
        /// produce more than two digits.
        /// </summary>
        public String ASCIIToHex(String Input)
        {

            StringBuilder outputstring = new StringBuilder();
            for (int i = 0; i < Input.Length; i++)
            {
                char nextchar = Input[i];
                outputstring.Append(Convert.ToInt32(nextchar).ToString("X2"));
            }

            return outputstring.ToString();
        }

        /// <summary>
        /// Reads pairs; a trailing odd character is skipped because the loop stops at Length - 2.
        /// "41" gives "A".
        /// </summary>
        public String HexToASCII(String Input)
        {
            StringBuilder outputstring = new StringBuilder();

            for (int i = 0; i <= Input.Length - 2; i += 2)
            {
                outputstring.Append(Convert.ToChar(Convert.ToByte(Input.Substring(i, 2), 16)));
            }

            return outputstring.ToString();
        }

        /// <summary>
        /// "X2" pads to at least two digits but never cuts a longer value.
        /// </summary>
        public string BinToHexPDA(string bin)
        {
            return BinToIntEx(bin).ToString("X2");
        }

        /// <summary>
        /// No padding: "0001" gives "1".
        /// </summary>
        public string BinToHex4PDA(string bin)
        {
            return BinToIntEx(bin).ToString("X");
        }

        /// <summary>
        /// Always at least four digits: "1" gives "0001".
        /// </summary>
        public string BinToHex4PDA4Digits(string bin)
        {
            return BinToIntEx(bin).ToString("X4");
        }

        /// <summary>
        /// Requires a length that is a multiple of 8; the Unique conversions pass 16-character
        /// strings.
        /// </summary>
        public long BinToInt(string bin)
        {
            if (bin == null)
                throw new ArgumentNullException("bin");
            if (bin.Length % 8 != 0)
                throw new ArgumentException("The length must be a multiple of 8", "bin");
            return Convert.ToInt64(bin, 2);
        }

        /// <summary>
        /// No length check; a 64-character string starting with '1' is read as a negative
        /// two's-complement value.
        /// </summary>
        public long BinToIntEx(string bin)
        {
            if (bin == null)
                throw new ArgumentNullException("bin");
            return Convert.ToInt64(bin, 2);
        }

        /// <summary>
        /// PadLeft only adds zeros, so a value wider than OutputLength keeps all its bits: 300 with
        /// length 8 gives nine characters.
        /// </summary>
        public string IntToBin(int Input, int OutputLength)
        {
            return Convert.ToString(Input, 2).PadLeft(OutputLength, '0');
        }

        /// <summary>
        /// Same padding rule for 64-bit values.
        /// </summary>
        public string Int64ToBin(Int64 Input, int OutputLength)
        {
            return Convert.ToString(Input, 2).PadLeft(OutputLength, '0');
        }

        /// <summary>
        /// Complements each bit character, and anything other than '0' becomes '0'. Any length
        /// works.
        /// </summary>
        public string GetBinaerInvert(string data)
        {
            char[] zdata = data.ToCharArray();
            string zback = "";

            for (int x = zdata.GetLowerBound(0); x <= zdata.GetUpperBound(0); x++)
            {
                if (zdata[x] == '0')
                {
                    zdata[x] = '1';
                }
                else
                {
                    zdata[x] = '0';
                }
                zback += zdata[x].ToString();
            }
            return zback;
        }

        /// <summary>
        /// Throws FormatException on any non-hex character; "FF" gives 255.
        /// </summary>
        public int HexToInt(string Input)
        {
            return Convert.ToInt32(Input, 16);
        }

        /// <summary>
        /// At least two digits: 5 gives "05".
        /// </summary>
        public string IntToHex(int Input)
        {
            return Input.ToString("X2");
        }

        /// <summary>
        /// Two hex digits per byte; an odd length throws, since the last Substring runs past the
        /// end.
        /// </summary>
        public byte[] HexToByteArray(string input)
        {
            byte[] output;

            int pos = 0;
            output = new byte[input.Length / 2];

            for (int i = 0; i <= input.Length - 1; i += 2)
            {
                output[pos] = Convert.ToByte(input.Substring(i, 2), 16);
                pos = pos + 1;
            }

            return output;
        }

        /// <summary>
        /// Concatenates every byte as two hex digits in array order.
        /// </summary>
        public string ByteToHex(byte[] src)
        {
            String back = String.Empty;
            for (int i = src.GetLowerBound(0); i <= src.GetUpperBound(0); i++)
            {
                back = back + src[i].ToString("X2");
            }
            return back;
        }

        public byte[] GetASCIIByte(String src)
        {
            System.Text.ASCIIEncoding converter = new System.Text.ASCIIEncoding();
            return converter.GetBytes(src);
        }

        /// <summary>
        /// Fixed 256-byte buffer: unused bytes stay 0, each character is cast to its low 8 bits,
        /// and a string over 256 characters throws IndexOutOfRangeException.
        /// </summary>
        public byte[] GetASCIIByteFix(String src)
        {
            byte[] back = new byte[256];
            for (int x = 0; x <= src.Length - 1; x++)
            {
                back[x] = (byte)(Convert.ToChar(src.Substring(x, 1)));
            }
            return back;
        }

        public char[] GetASCIIChar(String src)
        {
            return src.ToCharArray();
        }
    }
}
