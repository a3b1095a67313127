/*
 * Recursively exports a PLC user folder: its blocks, PLC data types or tag tables, chosen by the
 * folder's type, each go to ExportPlcItem with the same options and path, then each subfolder is
 * walked the same way. Errors are swallowed silently at every level.
 */
using System;
using System.Runtime.InteropServices;
using System.Xml.Serialization;
using Siemens.Engineering;
using Siemens.Engineering.AddIn.Menu;
using Siemens.Engineering.Compiler;
using Siemens.Engineering.Hmi;
using Siemens.Engineering.Hmi.RuntimeScripting;
using Siemens.Engineering.HmiUnified.UI.Base;
using Siemens.Engineering.Link;
using Siemens.Engineering.SW;
using Siemens.Engineering.SW.ExternalSources;
using Siemens.Engineering.SW.Tags;
using Siemens.Engineering.SW.Types;
using Siemens.Engineering.SW.Blocks;
using Siemens.Engineering.HW;
using Siemens.Engineering.HW.Features;
using Siemens.Engineering.Library;
using Siemens.Engineering.Library.MasterCopies;
using Siemens.Engineering.Library.Types;
using Siemens.Engineering.Download;
using Siemens.Engineering.Download.Messages;
using Siemens.Engineering.Hardware.Extending;
using Siemens.Engineering.Upload.Messages;

#pragma warning disable

namespace handletia
{
    [Guid("0D611811-A0F8-4F16-8D1B-4AFADC20E613"),ComVisible(true),ProgId("ibhhandle.tia")]
    public partial class CHandleTia : IHandleTiaInterface
    {
        public static void ExportAllSubItems(object exportFolder, ExportOptions exportOption,string exportPath)
        {
            // One failing item skips the rest of this folder, but the subfolder walk below still
            // runs.
            try { 
            // A folder matching none of these types exports nothing itself but is still searched
            // for subfolders.
            if (exportFolder is ProgramblockUserFolder)
            {
                    foreach (var item in (exportFolder as dynamic).Blocks)
                    {
                        ExportPlcItem(item, exportOption, exportPath);
                    }
            }
            if (exportFolder is ControllerDatatypeUserFolder)
            {
                    foreach (var item in (exportFolder as dynamic).Datatypes)
                    {
                        ExportPlcItem(item, exportOption, exportPath);
                    }
            }
            if (exportFolder is ControllerTagUserFolder)
            {
                    foreach (var item in (exportFolder as dynamic).TagTables)
                    {
                        ExportPlcItem(item, exportOption, exportPath);
                    }
            }
            }
            catch (Exception ex)
            {
            }
            // A null folder or one without Folders throws here through dynamic binding and is
            // caught, ending this branch.
            try
            {
                foreach (var item in (exportFolder as dynamic).Folders)
                {
                    // Each subfolder has its own catch, so one failing subtree does not stop its
                    // siblings.
                    try
                    {
                        ExportAllSubItems(item, exportOption, exportPath);
                    }
                    catch (Exception ex)
                    {
                    }
                }
            }
            catch (Exception ex)
            {
            }
        }
    }
}
