/*
 * Drives CSVImportFileManagerBase through a subclass that records each data row as its fields
 * joined by '|'. The first test checks that the header row is not passed on, that the #comma#
 * marker comes back as a comma, and that the file is moved into the archive folder. The second
 * checks that a row shorter than the header gets empty trailing fields.
 */
using System.Collections.Generic;
using System.Data;
using System.IO;
using Obtaza.PrideLia.DTS;
using Xunit;

namespace Obtaza.Tests.Core
{
    [Collection("Shell component")]
    public class CsvImportTests : CoreTestBase
    {
        /// <summary>An import of the kind 004 and 007 derive: it keeps each line it reads.</summary>
        private class LineImport : CSVImportFileManagerBase
        {
            public readonly List<string> Lines = new List<string>();

            public LineImport(string filePath, string archivePath) : base(filePath, 3, true, archivePath) { }

            protected override bool InitializeFileReading() { return true; }
            /// <summary>
            /// string.Join writes an empty or DBNull field as nothing, so a missing last column
            /// shows as a trailing '|', as in "CAM|Camden|12.50|".
            /// </summary>
            protected override bool ReadLine(DataRow row) { Lines.Add(string.Join("|", row.ItemArray)); return true; }
            protected override bool FinalizeFileReading() { return true; }
        }

        [Fact]
        public void CsvFileIsReadAndArchived()
        {
            string archive = Directory.CreateDirectory(Path.Combine(_folder, "Archive")).FullName;
            string file = Path.Combine(_folder, "Sales.csv");
            File.WriteAllText(file, "Shop,Name,Amount\nCAM,\"Camden#comma# North\",12.50\nSOH,Soho,3\n");

            LineImport import = new LineImport(file, archive);

            Assert.True(import.ReadFile());
            Assert.Equal(new[] { "CAM|Camden, North|12.50", "SOH|Soho|3" }, import.Lines);
            // The source is gone and a file of the same name is in the archive, so the file was
            // moved rather than copied.
            Assert.False(File.Exists(file));
            Assert.True(File.Exists(Path.Combine(archive, "Sales.csv")));
        }

        [Fact]
        public void RowShorterThanTheHeaderLeavesItsLastColumnsEmpty()
        {
            string archive = Directory.CreateDirectory(Path.Combine(_folder, "Archive")).FullName;
            string file = Path.Combine(_folder, "Sales.csv");
            File.WriteAllText(file, "Shop,Name,Amount,Note\nCAM,Camden,12.50\nSOH,Soho,3,Late\n");

            LineImport import = new LineImport(file, archive);

            Assert.True(import.ReadFile());
            Assert.Equal(new[] { "CAM|Camden|12.50|", "SOH|Soho|3|Late" }, import.Lines);
        }
    }
}
