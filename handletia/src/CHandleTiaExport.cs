using System.IO;
using Siemens.Engineering;

namespace handletia
{
    public partial class CHandleTia
    {
        /// <summary>
        /// Exports one block, data type or tag table into exportPath, to a file named after the item.
        /// </summary>
        private static void ExportPlcItem(dynamic item, ExportOptions exportOption, string exportPath)
        {
            item.Export(new FileInfo(Path.Combine(exportPath, (string)item.Name + ".xml")), exportOption);
        }
    }
}
