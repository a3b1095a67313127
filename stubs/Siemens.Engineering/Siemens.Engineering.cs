// Stand-in for Siemens.Engineering, the API of the engineering system that hosts handletia: a host
// program that cannot be had here. It holds the user folders of blocks, data types and tag tables,
// their items, and an item's export into a file.
using System.Collections.Generic;
using System.IO;
using System.Xml.Linq;

namespace Siemens.Engineering
{
    public enum ExportOptions
    {
        None
    }
}

namespace Siemens.Engineering.SW
{
    // A block, data type or tag table of a user folder.
    public class PlcItem
    {
        public PlcItem(string name)
        {
            Name = name;
        }

        public string Name { get; }

        // Writes the item to the file; a file that already exists is refused with an IOException.
        public void Export(FileInfo path, ExportOptions exportOptions)
        {
            using (FileStream file = path.Open(FileMode.CreateNew))
                new XElement("PlcItem", new XAttribute("Name", Name)).Save(file);
        }
    }
}

namespace Siemens.Engineering.SW.Blocks
{
    public class ProgramblockUserFolder
    {
        public List<PlcItem> Blocks { get; } = new List<PlcItem>();
        public List<ProgramblockUserFolder> Folders { get; } = new List<ProgramblockUserFolder>();
    }
}

namespace Siemens.Engineering.SW.Types
{
    public class ControllerDatatypeUserFolder
    {
        public List<PlcItem> Datatypes { get; } = new List<PlcItem>();
        public List<ControllerDatatypeUserFolder> Folders { get; } = new List<ControllerDatatypeUserFolder>();
    }
}

namespace Siemens.Engineering.SW.Tags
{
    public class ControllerTagUserFolder
    {
        public List<PlcItem> TagTables { get; } = new List<PlcItem>();
        public List<ControllerTagUserFolder> Folders { get; } = new List<ControllerTagUserFolder>();
    }
}

// Nothing of these namespaces is used; each type only makes its namespace exist.
namespace Siemens.Engineering.AddIn.Menu { internal class Placeholder { } }
namespace Siemens.Engineering.Compiler { internal class Placeholder { } }
namespace Siemens.Engineering.Hmi { internal class Placeholder { } }
namespace Siemens.Engineering.Hmi.RuntimeScripting { internal class Placeholder { } }
namespace Siemens.Engineering.HmiUnified.UI.Base { internal class Placeholder { } }
namespace Siemens.Engineering.Link { internal class Placeholder { } }
namespace Siemens.Engineering.SW.ExternalSources { internal class Placeholder { } }
namespace Siemens.Engineering.HW { internal class Placeholder { } }
namespace Siemens.Engineering.HW.Features { internal class Placeholder { } }
namespace Siemens.Engineering.Library { internal class Placeholder { } }
namespace Siemens.Engineering.Library.MasterCopies { internal class Placeholder { } }
namespace Siemens.Engineering.Library.Types { internal class Placeholder { } }
namespace Siemens.Engineering.Download { internal class Placeholder { } }
namespace Siemens.Engineering.Download.Messages { internal class Placeholder { } }
namespace Siemens.Engineering.Hardware.Extending { internal class Placeholder { } }
namespace Siemens.Engineering.Upload.Messages { internal class Placeholder { } }
