// Stand-in for the OPC DA server "RenneTo.IBHOPC.DA.1", a server that cannot be had here. It creates
// and removes the groups of the PLC "Steuerung1" (Plc.cs, OpcGroup.cs) and gives the text of each code.
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using OpcRcw.Da;

namespace RenneTo.IBHOPC
{
    [ComVisible(true), ProgId("RenneTo.IBHOPC.DA.1")]
    public class OpcServer : IOPCServer
    {
        internal const int S_OK = 0;
        internal const int S_FALSE = 1;
        internal const int OPC_E_INVALIDHANDLE = unchecked((int)0xC0040001);
        internal const int OPC_E_UNKNOWNITEMID = unchecked((int)0xC0040007);
        internal const int OPC_E_INVALIDITEMID = unchecked((int)0xC0040008);
        internal const int DISP_E_TYPEMISMATCH = unchecked((int)0x80020005);
        internal const int DISP_E_OVERFLOW = unchecked((int)0x8002000A);
        internal const int E_INVALIDARG = unchecked((int)0x80070057);
        internal const int CONNECT_E_NOCONNECTION = unchecked((int)0x80040200);
        internal const int MinUpdateRate = 100;

        static readonly Dictionary<int, string> Texts = new Dictionary<int, string>
        {
            { S_OK, "The operation succeeded." },
            { OPC_E_INVALIDHANDLE, "The item handle is not valid." },
            { OPC_E_UNKNOWNITEMID, "The item ID names no PLC of this server." },
            { OPC_E_INVALIDITEMID, "The item ID names no memory word." },
            { DISP_E_TYPEMISMATCH, "The value is no number of the item's type." },
            { DISP_E_OVERFLOW, "The value lies outside the range of the item's type." },
            { E_INVALIDARG, "An argument is not valid." },
            { CONNECT_E_NOCONNECTION, "No such connection." },
        };

        readonly Dictionary<int, OpcGroup> groups = new Dictionary<int, OpcGroup>();
        int lastGroupHandle;

        internal static COMException Error(int code)
        {
            return new COMException(Texts[code], code);
        }

        /// <summary>
        /// szName, pTimeBias, pPercentDeadband, dwLCID and riid are ignored here, and the group
        /// comes back for any riid. An OPC DA server keeps the name, refuses a duplicate and
        /// returns the interface that riid asks for.
        /// </summary>
        public void AddGroup(string szName, int bActive, int dwRequestedUpdateRate, int hClientGroup, IntPtr pTimeBias,
            IntPtr pPercentDeadband, int dwLCID, out int phServerGroup, out int pRevisedUpdateRate, ref Guid riid,
            out object ppUnk)
        {
            var group = new OpcGroup(hClientGroup, Math.Max(dwRequestedUpdateRate, MinUpdateRate));
            lock (groups)
            {
                phServerGroup = ++lastGroupHandle;
                groups.Add(phServerGroup, group);
            }
            group.SetActive(bActive != 0);
            pRevisedUpdateRate = group.UpdateRate;
            ppUnk = group;
        }

        public void RemoveGroup(int hServerGroup, int bForce)
        {
            OpcGroup group;
            lock (groups)
            {
                if (!groups.TryGetValue(hServerGroup, out group)) throw Error(E_INVALIDARG);
                groups.Remove(hServerGroup);
            }
            group.SetActive(false);
        }

        /// <summary>
        /// dwLocale is ignored here, so the text is always English, while an OPC DA server gives it
        /// in the requested locale where it can.
        /// </summary>
        public void GetErrorString(int dwError, int dwLocale, out string ppString)
        {
            if (!Texts.TryGetValue(dwError, out ppString)) throw Error(E_INVALIDARG);
        }
    }
}
