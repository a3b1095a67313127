using System;
using System.IO;
using handletia;
using Siemens.Engineering;
using Siemens.Engineering.SW;
using Siemens.Engineering.SW.Blocks;
using Siemens.Engineering.SW.Tags;
using Siemens.Engineering.SW.Types;

// Builds a small tree in the Siemens.Engineering stand-in, exports each of its folders into the folder
// named on the command line, and lists the files there.
static class Program
{
    static void Main(string[] args)
    {
        var blocks = new ProgramblockUserFolder
        {
            Blocks = { new PlcItem("Main"), new PlcItem("Conveyor") },
            Folders = { new ProgramblockUserFolder { Blocks = { new PlcItem("Gripper") } } }
        };
        var types = new ControllerDatatypeUserFolder { Datatypes = { new PlcItem("Position") } };
        var tags = new ControllerTagUserFolder { TagTables = { new PlcItem("Inputs"), new PlcItem("Outputs") } };

        Directory.CreateDirectory(args[0]);
        foreach (object folder in new object[] { blocks, types, tags })
            CHandleTia.ExportAllSubItems(folder, ExportOptions.None, args[0]);
        foreach (string file in Directory.GetFiles(args[0]))
            Console.WriteLine(Path.GetFileName(file));
    }
}
