using System.Linq;
using Xunit;
using static TorviTec.Tests.Rig;

namespace TorviTec.Tests
{
    /// <summary>
    /// The rules the NFC jobs rest on: the tag check, the NDEF read, the message a write builds
    /// and its padding.
    /// </summary>
    public class NfcRulesTests : WindowTests
    {
        // Blocks 00 to 03 of a tag with a 7-byte UID, then the NDEF area.
        static string Dump(params string[] ndefBlocks)
        {
            string[] blocks = new[] { "04A1B29F", "C3D4E5F6", "04480000", "E1101200" }.Concat(ndefBlocks)
                .Concat(Enumerable.Repeat("00000000", 12 - ndefBlocks.Length)).ToArray();
            return string.Concat(blocks.Select((b, i) => "[B" + i.ToString("X2") + "]:" + b + "\r"));
        }

        static string Read(NFCTag tag)
        {
            string result = null;
            tag.NFCReadData += (sender, data, isNfc) => result = isNfc + " " + data;
            tag.End = true;
            return result;
        }

        [Fact]
        public void NdefReadGivesThePrefixAndTextOfTheUriRecord()
        {
            var tag = new NFCTag("[TAG]:15.12.26-10:20-42-04A1B2C3D4E5F6") { ReceiveStr = Dump("0308D101", "04550461", "6263FE00") };
            Assert.Equal("True https://abc", Read(tag));

            tag = new NFCTag("[TAG]:15.12.26-10:20-42-04A1B2C3D4E5F6") { ReceiveStr = Dump() };
            Assert.Equal("False No NFC Tag found", Read(tag));

            // A record without the FE terminator is not taken.
            tag = new NFCTag("[TAG]:15.12.26-10:20-42-04A1B2C3D4E5F6") { ReceiveStr = Dump("0308D101", "04550461", "62630000") };
            Assert.Equal("False No NFC Tag found", Read(tag));
        }

        [Fact]
        public void WriteBuildsTheNdefMessageFromBlock03()
        {
            var tag = new NFCTag("[TAG]:15.12.26-10:20-42-04A1B2C3D4E5F6") { ReceiveStr = Dump(), WriteStart = true, WriteNDEF_Message = "abc", WriteURI_Key = "04" };
            string written = null;
            tag.NFCWriteData += (sender, data, block, length) => written = block + " " + data;

            tag.End = true;

            // The worked example of the comment: E1101200 03 08 D1 01 04 55 key 616263 FE.
            Assert.Equal("03 E11012000308D101045504616263FE", written);
        }

        [Fact]
        public void OnlyTypeFortyTwoIsAnNfcTagAndBlocksArePaddedToWholeBlocks()
        {
            Assert.True((bool)Call(frm, "IsNFCTag", "[TAG]:15.12.26-10:20-42-04A1B2C3D4E5F6"));
            Assert.False((bool)Call(frm, "IsNFCTag", "[TAG]:15.12.26-10:20-06-3E8000000001"));
            Assert.False((bool)Call(frm, "IsNFCTag", "[ERR]: NO TAG"));

            Assert.Equal("A1B2C300", Call(frm, "GetFillUp", "A1B2C3"));
            Assert.Equal("A1B2C3D4", Call(frm, "GetFillUp", "A1B2C3D4"));
        }

        [Fact]
        public void DisplayAndReaderBoxesMakeTheirBitCodes()
        {
            Get<System.Windows.Forms.CheckBox>("cbDisplay").Checked = true;
            Get<System.Windows.Forms.CheckBox>("cbFont").Checked = true;
            Get<System.Windows.Forms.CheckBox>("cbReaderLF").Checked = true;
            Get<System.Windows.Forms.CheckBox>("cbReaderUHF").Checked = true;

            Assert.Equal("03", Call(frm, "CheckDisplayBits"));
            Assert.Equal("05", Call(frm, "CheckReaderBits"));

            // The reader's hardware code enables just its bands; an unknown code changes nothing.
            Call(frm, "SetReaderBits", "02");
            Call(frm, "SetReaderBits", "1F");
            Assert.Equal(new[] { false, true, false }, new[] { "cbReaderLF", "cbReaderHF", "cbReaderUHF" }.Select(b => Get<System.Windows.Forms.CheckBox>(b).Enabled));
        }
    }
}
