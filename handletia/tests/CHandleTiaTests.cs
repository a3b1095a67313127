using System;
using System.IO;
using System.Linq;
using Siemens.Engineering;
using Siemens.Engineering.SW;
using Siemens.Engineering.SW.Blocks;
using Siemens.Engineering.SW.Tags;
using Siemens.Engineering.SW.Types;
using Xunit;

namespace handletia.Tests
{
    public class CHandleTiaTests
    {
        /// <summary>
        /// A Guid name gives each instance a directory that no other test writes to, and xUnit
        /// makes one instance per test.
        /// </summary>
        readonly string exportPath = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName;

        string[] ExportedFiles()
        {
            // The names are sorted so the check does not depend on export or directory order.
            return Directory.GetFiles(exportPath).Select(Path.GetFileName).OrderBy(f => f).ToArray();
        }

        [Fact]
        public void ExportsEveryItemOfTheTreeWithItsSubfolders()
        {
            var blocks = new ProgramblockUserFolder
            {
                Blocks = { new PlcItem("Main"), new PlcItem("Conveyor") },
                Folders = { new ProgramblockUserFolder { Blocks = { new PlcItem("Gripper") } } }
            };
            var types = new ControllerDatatypeUserFolder { Datatypes = { new PlcItem("Position") } };
            var tags = new ControllerTagUserFolder { TagTables = { new PlcItem("Inputs"), new PlcItem("Outputs") } };

            foreach (object folder in new object[] { blocks, types, tags })
                CHandleTia.ExportAllSubItems(folder, ExportOptions.None, exportPath);

            // Gripper comes from the nested folder, so all six items of the three folder kinds are
            // written.
            Assert.Equal(new[] { "Conveyor.xml", "Gripper.xml", "Inputs.xml", "Main.xml", "Outputs.xml", "Position.xml" }, ExportedFiles());
        }

        [Fact]
        public void AFailingItemStopsTheRestOfItsFolderButNotItsSubfolders()
        {
            // A Main.xml already present makes Main's export fail. The call still returns,
            // Conveyor after it is skipped, Gripper in the subfolder is written, and the old file
            // stays.
            File.WriteAllText(Path.Combine(exportPath, "Main.xml"), "older");
            var blocks = new ProgramblockUserFolder
            {
                Blocks = { new PlcItem("Main"), new PlcItem("Conveyor") },
                Folders = { new ProgramblockUserFolder { Blocks = { new PlcItem("Gripper") } } }
            };

            CHandleTia.ExportAllSubItems(blocks, ExportOptions.None, exportPath);

            Assert.Equal(new[] { "Gripper.xml", "Main.xml" }, ExportedFiles());
            Assert.Equal("older", File.ReadAllText(Path.Combine(exportPath, "Main.xml")));
        }
    }
}
