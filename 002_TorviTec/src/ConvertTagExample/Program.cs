/*
 * Runs a tag number, and optionally five ISO fields, through fixed lists of conversions on one
 * TConvertTagDRADELOR and prints the five blocks each yields. For each conversion the inputs are
 * set first, then TagConvert, then Active is set to true, and only then are the blocks read.
 */
using System;
using ConvertTagLib;

namespace ConvertTagExample
{
    /// <summary>
    /// Example: prints the blocks that TConvertTagDRADELOR writes for a tag number.
    /// Usage: ConvertTagExample.exe UNIQUE_NR [NATIONAL COUNTRY DATABLOCK RESERVED ANIMAL]
    /// </summary>
    static class Program
    {
        static readonly string[] UniqueConversions = { "Q5ToUnique", "HitagToUnique", "Hitag2ToUnique", "A5557ToUnique" };
        static readonly string[] ISOConversions = { "Q5ToISO", "HitagToISO", "A5557ToISO", "EM4305ToISO", "HitagMueToISO" };

        static int Main(string[] args)
        {
            // Only one or six arguments are accepted; with three, for example, the usage line goes
            // to stderr and the exit code is 1.
            if (args.Length != 1 && args.Length != 6)
            {
                Console.Error.WriteLine("Usage: ConvertTagExample UNIQUE_NR [NATIONAL COUNTRY DATABLOCK RESERVED ANIMAL]");
                return 1;
            }

            TConvertTagDRADELOR convert = new TConvertTagDRADELOR();
            Console.WriteLine(convert.Version);
            convert.UniqueNr = args[0];
            foreach (string name in UniqueConversions)
            {
                convert.TagConvert = name;
                convert.Active = true;
                Print(convert);
            }

            if (args.Length == 6)
            {
                // Convert.ToInt64 throws FormatException on non-numeric text, so a bad field ends
                // the run after the unique blocks are already printed.
                convert.NationalCode = Convert.ToInt64(args[1]);
                convert.CountryCode = Convert.ToInt64(args[2]);
                convert.DataBlock = Convert.ToInt64(args[3]);
                convert.ReservedCode = Convert.ToInt64(args[4]);
                foreach (string name in ISOConversions)
                {
                    // Each ISO conversion consumes the packed bits, so the last setter runs again.
                    convert.Animal = Convert.ToInt64(args[5]);
                    convert.TagConvert = name;
                    convert.Active = true;
                    Print(convert);
                }
                // Takes the raw argument strings rather than the parsed numbers, and its hex
                // result is passed on to CalcISOToBinaery.
                string hex = convert.CalcISODataToHexString(args[1], args[2], args[3], args[4], args[5]);
                Console.WriteLine("ISO hex:        " + hex + " = " + convert.CalcISOToBinaery(hex));
            }
            return 0;
        }

        static void Print(TConvertTagDRADELOR convert)
        {
            // {0,-15} pads the name to 15 characters, so "Q5ToUnique:" (11) gets four spaces and
            // the block columns line up.
            Console.WriteLine("{0,-15} {1} {2} {3} {4} {5}", convert.TagConvert + ":", convert.Block_1, convert.Block_2,
                convert.Block_3, convert.Block_4, convert.Block_5);
        }
    }
}
