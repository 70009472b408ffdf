using ConvertTagLib;
using Xunit;

namespace TorviTec.Tests
{
    public class ConvertTagTests
    {
        // The frame of "0123456789": nine header ones, each digit with its even parity bit, the
        // column parity 0001 and the stop bit, worked out by hand: FF806532 54C7C642.
        [Theory]
        [InlineData("Q5ToUnique", "6001F004")]
        [InlineData("HitagToUnique", "CA2400AA")]
        [InlineData("Hitag2ToUnique", "02123456")]
        [InlineData("A5557ToUnique", "60148040")]
        public void UniqueConversionsEncodeTheNumberFrame(string conversion, string block1)
        {
            var convert = new TConvertTagDRADELOR { UniqueNr = "0123456789", TagConvert = conversion };
            convert.Active = true;

            Assert.True(convert.Active);
            Assert.Equal(new[] { block1, "FF806532", "54C7C642", "", "" },
                new[] { convert.Block_1, convert.Block_2, convert.Block_3, convert.Block_4, convert.Block_5 });
        }

        // National 999, country 276, data block 1, reserved 0, animal 1: the frame with its
        // CRC (x^16 + x^12 + x^5 + 1 over the bits fed as the comments describe) was computed
        // apart from the library; A5557 complements it, EM4305 and HitagMue reverse each block.
        [Theory]
        [InlineData("Q5ToISO", "6000F0E8 003CFC08 040201A2 C0406337 18040201")]
        [InlineData("HitagToISO", "CA4800AA 003CFC08 040201A2 C0406337 18040201")]
        [InlineData("A5557ToISO", "60090080 FFC303F7 FBFDFE5D 3FBF9CC8 E7FBFDFE")]
        [InlineData("EM4305ToISO", "0002008F 103F3C00 45804020 ECC60203 80402018")]
        [InlineData("HitagMueToISO", "0002008F 103F3C00 45804020 ECC60203 80402018")]
        public void ISOConversionsEncodeTheFieldsWithTheirCRC(string conversion, string blocks)
        {
            var convert = new TConvertTagDRADELOR();
            convert.NationalCode = 999;
            convert.CountryCode = 276;
            convert.DataBlock = 1;
            convert.ReservedCode = 0;
            convert.Animal = 1;
            convert.TagConvert = conversion;
            convert.Active = true;

            Assert.False(convert.Active);
            Assert.Equal(blocks, string.Join(" ", convert.Block_1, convert.Block_2, convert.Block_3, convert.Block_4, convert.Block_5));
        }

        [Fact]
        public void ReversedISOBlocksKeepTheirLeadingZeros()
        {
            // National 69 leaves the low four bits of block 4 zero, so reversed it starts with 0.
            var convert = new TConvertTagDRADELOR { NationalCode = 69, CountryCode = 276, DataBlock = 1, ReservedCode = 0, Animal = 1, TagConvert = "EM4305ToISO" };
            convert.Active = true;

            Assert.Equal("0C5E0203", convert.Block_4);
        }

        [Theory]
        [InlineData("80014500000003E7", false)]
        [InlineData("E7C0000000A28001", true)]
        public void HexStringDecodesIntoTheISOFields(string hex, bool reverse)
        {
            long national = 0, country = 0, dataBlock = 0, reserved = 0, animal = 0;
            new TConvertTagDRADELOR().CalcHEXStringToISOData(hex, ref national, ref country, ref dataBlock, ref reserved, ref animal, reverse);

            Assert.Equal(new long[] { 999, 276, 1, 0, 1 }, new[] { national, country, dataBlock, reserved, animal });
        }

        [Fact]
        public void ISOFieldsEncodeIntoBitReversedHexBytes()
        {
            var convert = new TConvertTagDRADELOR();

            // Animal 1 and reserved 0 make the first byte 10000000, written reversed as "01".
            Assert.Equal("0180A2000000C0E7", convert.CalcISODataToHexString("999", "276", "1", "0", "1"));
            Assert.Equal("1010010100000001", convert.CalcISOToBinaery("A501"));
        }

        [Fact]
        public void UnknownConversionLeavesActiveFalse()
        {
            var convert = new TConvertTagDRADELOR { UniqueNr = "0123456789", TagConvert = "Q5ToUniqe" };
            convert.Active = true;

            Assert.False(convert.Active);
        }

        [Fact]
        public void HexStringOfWrongLengthGivesMinusOneFields()
        {
            long national = 0, country = 0, dataBlock = 0, reserved = 0, animal = 0;
            new TConvertTagDRADELOR().CalcHEXStringToISOData("80014500000003E", ref national, ref country, ref dataBlock, ref reserved, ref animal, false);

            Assert.Equal(new long[] { -1, -1, -1, -1, -1 }, new[] { national, country, dataBlock, reserved, animal });
        }
    }
}
