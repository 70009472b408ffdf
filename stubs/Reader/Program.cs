// Stand-in for the MultiPen reader, a device this machine lacks. It plays the reader on
// stdin/stdout; start-reader runs it behind a pseudo-terminal made by socat.
// Arguments: [TYPE UID [URL]], the tag lying on the reader (none when left out). An NFC tag
// (type 42) has 16 blocks of memory: its UID bytes, the capability container, then the NDEF
// area, which holds a URI record of URL when one is given.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;

namespace Reader
{
    static class Program
    {
        const int Capacity = 0x3E8;
        /// <summary>
        /// The table holds just the first five identifier codes of the NFC Forum URI record; the
        /// standard defines more (0x05 "tel:" onward). Here a URL with any other prefix gets code 0
        /// and is stored in full.
        /// </summary>
        static readonly string[] UriPrefixes = { "", "http://www.", "https://www.", "http://", "https://" };

        static TimeSpan clockOffset = TimeSpan.Zero;
        static readonly List<string> memory = new List<string>();
        static readonly Dictionary<string, string> config = new Dictionary<string, string> { { "08", "07" }, { "09", "03" }, { "03", "01" } };
        static string tagType, uid;
        static string[] blocks;
        static TextWriter output;
        static readonly StringBuilder reply = new StringBuilder();

        static void Main(string[] args)
        {
            if (args.Length >= 2)
            {
                tagType = args[0];
                uid = args[1].ToUpperInvariant();
                if (tagType == "42")
                    blocks = NfcMemory(uid, args.Length > 2 ? args[2] : null);
            }
            output = new StreamWriter(Console.OpenStandardOutput(), Encoding.ASCII) { AutoFlush = true };
            Stream input = Console.OpenStandardInput();
            var line = new StringBuilder();
            int b;
            while ((b = input.ReadByte()) >= 0)
            {
                if (b == '\r' || b == '\n')
                {
                    if (line.Length > 0)
                    {
                        Answer(line.ToString());
                        Send();
                    }
                    line.Clear();
                    continue;
                }
                line.Append((char)b);
                // With echo on (register 0E), each character goes back as it comes.
                if (config.ContainsKey("0E") && config["0E"] == "01")
                    output.Write((char)b);
                // The Bluetooth module's command mode is asked for without a CR.
                if (line.ToString() == "$$$")
                {
                    Reply("CMD");
                    Send();
                    line.Clear();
                }
            }
        }

        static void Reply(string text)
        {
            reply.Append(text + "\r");
        }

        /// <summary>
        /// A reply goes out in one piece, however many lines it has.
        /// </summary>
        static void Send()
        {
            output.Write(reply.ToString());
            reply.Clear();
        }

        static DateTime Clock()
        {
            return DateTime.Now + clockOffset;
        }

        static void Answer(string command)
        {
            command = command.TrimStart('@').Trim();
            string[] word = command.Split(new[] { ' ', ',' }, StringSplitOptions.RemoveEmptyEntries);
            switch (word.Length == 0 ? "" : word[0])
            {
                case "sv":
                    Reply("[SNR]:TLB-30 V1.06 S/N:17.0001");
                    break;
                case "td":
                    if (uid == null)
                    {
                        Reply("[ERR]: NO TAG");
                        break;
                    }
                    string read = "[TAG]:" + Clock().ToString("dd.MM.yy-HH:mm", CultureInfo.InvariantCulture) + "-" + tagType + "-" + uid;
                    if (memory.Count < Capacity)
                        memory.Add(read);
                    Reply(read);
                    break;
                case "mr":
                case "md":
                    if (memory.Count == 0)
                        Reply("[ERR]: MEMORY EMPTY");
                    foreach (string stored in word[0] == "mr" ? memory.Skip(memory.Count - 1) : memory)
                        Reply(stored);
                    break;
                case "ms":
                    Reply("[MEM] (" + memory.Count.ToString("X") + " of " + Capacity.ToString("X") + " blocks)");
                    break;
                case "me":
                    memory.Clear();
                    Reply("[ERR]:000");
                    break;
                case "st":
                case "sd":
                    SetClock(word);
                    break;
                case "tr":
                    ReadBlocks(word);
                    break;
                case "tw":
                    WriteBlock(word);
                    break;
                case "cw":
                    if (word.Length < 3)
                        goto default;
                    config[word[1].ToUpperInvariant()] = word[2].ToUpperInvariant();
                    Reply("[ERR]:000");
                    break;
                case "cr":
                    if (word.Length < 2)
                        goto default;
                    string register = word[1].ToUpperInvariant();
                    Reply("[C" + register + "]:" + (config.ContainsKey(register) ? config[register] : "00"));
                    break;
                case "s-":
                case "sy":
                    Reply("AOK");
                    break;
                case "---":
                    Reply("END");
                    break;
                default:
                    Reply("[ERR]: UNKNOWN COMMAND");
                    break;
            }
        }

        static void SetClock(string[] word)
        {
            DateTime now = Clock(), set;
            string format = word[0] == "st" ? "HH:mm" : "dd.MM.yy";
            if (word.Length < 2 || !DateTime.TryParseExact(word[1], format, CultureInfo.InvariantCulture, DateTimeStyles.None, out set))
            {
                Reply("[ERR]:001");
                return;
            }
            DateTime clock = word[0] == "st" ? now.Date + set.TimeOfDay : set.Date + now.TimeOfDay;
            clockOffset = clock - DateTime.Now;
            Reply("[ERR]:000");
        }

        static void ReadBlocks(string[] word)
        {
            int first, count;
            if (uid == null || blocks == null)
            {
                Reply(uid == null ? "[ERR]: NO TAG" : "[ERR]: NO MEMORY");
                return;
            }
            if (word.Length < 3 || !int.TryParse(word[1], NumberStyles.HexNumber, null, out first)
                || !int.TryParse(word[2], NumberStyles.HexNumber, null, out count))
            {
                Reply("[ERR]:001");
                return;
            }
            int last = Math.Min(first + count, blocks.Length);
            for (int i = first; i < last; i++)
                Reply("[B" + i.ToString("X2") + "]:" + blocks[i]);
            Reply("[OK]: " + (last - first) + " blocks read.");
        }

        // The block number comes in decimal, as the program writes it.
        static void WriteBlock(string[] word)
        {
            int block;
            if (uid == null || blocks == null)
            {
                Reply(uid == null ? "[ERR]: NO TAG" : "[ERR]: NO MEMORY");
                return;
            }
            if (word.Length < 4 || !int.TryParse(word[1], out block) || block < 3 || block >= blocks.Length
                || word[3].Length != 8 || !word[3].All(Uri.IsHexDigit))
            {
                Reply("[ERR]:002");
                return;
            }
            blocks[block] = word[3].ToUpperInvariant();
            Reply("[ERR]:000");
        }

        /// <summary>
        /// The memory of an NFC tag with a 7-byte UID: UID0-2 and BCC0, UID3-6, BCC1 and the lock
        /// bytes, the capability container, then an NDEF TLV with one URI record of url.
        /// </summary>
        static string[] NfcMemory(string id, string url)
        {
            byte[] u = Enumerable.Range(0, 7).Select(i => Convert.ToByte(id.PadRight(14, '0').Substring(2 * i, 2), 16)).ToArray();
            var bytes = new List<byte> { u[0], u[1], u[2], (byte)(0x88 ^ u[0] ^ u[1] ^ u[2]), u[3], u[4], u[5], u[6],
                (byte)(u[3] ^ u[4] ^ u[5] ^ u[6]), 0x48, 0x00, 0x00, 0xE1, 0x10, 0x12, 0x00 };
            if (url != null)
            {
                int code = Enumerable.Range(1, 4).Where(i => url.StartsWith(UriPrefixes[i])).OrderByDescending(i => UriPrefixes[i].Length).FirstOrDefault();
                byte[] rest = Encoding.ASCII.GetBytes(url.Substring(UriPrefixes[code].Length));
                bytes.AddRange(new byte[] { 0x03, (byte)(rest.Length + 5), 0xD1, 0x01, (byte)(rest.Length + 1), 0x55, (byte)code });
                bytes.AddRange(rest);
                bytes.Add(0xFE);
            }
            bytes.AddRange(new byte[64 - bytes.Count]);
            return Enumerable.Range(0, 16).Select(i => string.Concat(bytes.Skip(4 * i).Take(4).Select(x => x.ToString("X2")))).ToArray();
        }
    }
}
