/*
 * Writes a small dBase III file byte by byte, converts it with DBFFileConverterToCSV and checks
 * the result. It expects a .csv of the same name beside the input, the .dbf removed and the field
 * names as the header row. Numbers lose their trailing zeros (12.50 becomes 12.5, 3.00 becomes 3),
 * and a value holding a comma is quoted.
 */
using System;
using System.IO;
using System.Text;
using Obtaza.PrideLia.DTS;
using Xunit;

namespace Obtaza.Tests.Core
{
    [Collection("Shell component")]
    public class DbfToCsvTests : CoreTestBase
    {
        [Fact]
        public void DbfFileBecomesCsv()
        {
            string dbf = Path.Combine(_folder, "CSHICAP0.dbf");
            // Each text must be exactly 11 characters: 6 for SHOP, then 5 for AMOUNT, e.g. "CAM
            // " followed by "12.50".
            File.WriteAllBytes(dbf, DbaseFile(new[] { "CAM   12.50", "SOH    3.00", "C,M    1.00" }));

            string csv = DBFFileConverterToCSV.ConvertDBFFile(dbf);

            Assert.Equal(Path.Combine(_folder, "CSHICAP0.csv"), csv);
            Assert.False(File.Exists(dbf));
            // A value holding a comma is quoted, so it stays one field.
            Assert.Equal(new[] { "SHOP,AMOUNT", "CAM,12.5", "SOH,3", "\"C,M\",1" }, File.ReadAllLines(csv));
        }

        /// <summary>A dBase III file with the fields SHOP C(6) and AMOUNT N(5,2), one record per text.</summary>
        private static byte[] DbaseFile(string[] records)
        {
            MemoryStream stream = new MemoryStream();
            BinaryWriter writer = new BinaryWriter(stream, Encoding.ASCII);
            writer.Write(new byte[] { 3, 124, 1, 1 });
            writer.Write(records.Length);
            // The header length adds the 32-byte file header, 32 bytes for each of the two field
            // descriptors and one terminator byte, 97 in all.
            writer.Write((short)(32 + 2 * 32 + 1));
            // The record length is 12: one deletion-flag byte plus the 6 bytes of SHOP and the 5
            // of AMOUNT.
            writer.Write((short)12);
            writer.Write(new byte[20]);
            foreach (Tuple<string, char, byte, byte> field in new[] { Tuple.Create("SHOP", 'C', (byte)6, (byte)0), Tuple.Create("AMOUNT", 'N', (byte)5, (byte)2) })
            {
                // Each descriptor is 11 name bytes, a type byte, 4 reserved bytes, the length, the
                // decimal count and 14 reserved bytes, 32 bytes in total.
                writer.Write(Encoding.ASCII.GetBytes(field.Item1.PadRight(11, '\0')));
                writer.Write((byte)field.Item2);
                writer.Write(new byte[4]);
                writer.Write(field.Item3);
                writer.Write(field.Item4);
                writer.Write(new byte[14]);
            }
            writer.Write((byte)0x0D);
            foreach (string record in records)
                writer.Write(Encoding.ASCII.GetBytes(" " + record));
            writer.Write((byte)0x1A);
            return stream.ToArray();
        }
    }
}
