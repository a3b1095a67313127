// Stand-in for the OPC DA interop declarations (OpcRcw.Da and OpcRcw.Comn) that both OPC windows
// use; no registry serves them. It holds only the members that the windows call or implement.
using System;

namespace OpcRcw.Da
{
    public struct FILETIME
    {
        public int dwLowDateTime;
        public int dwHighDateTime;
    }

    public struct OPCITEMDEF
    {
        public string szAccessPath;
        public string szItemID;
        public int bActive;
        public int hClient;
        public int dwBlobSize;
        public IntPtr pBlob;
        public short vtRequestedDataType;
    }

    /// <summary>
    /// Only hServer is declared here, so each marshalled result is four bytes, narrower than the
    /// interop struct.
    /// </summary>
    public struct OPCITEMRESULT
    {
        public int hServer;
    }

    /// <summary>
    /// None of these interfaces has ComImport or a Guid attribute, so typeof(...).GUID is one that
    /// .NET generates, not the OPC interface id that the interop assembly declares.
    /// </summary>
    public interface IOPCServer
    {
        void AddGroup(string szName, int bActive, int dwRequestedUpdateRate, int hClientGroup, IntPtr pTimeBias,
            IntPtr pPercentDeadband, int dwLCID, out int phServerGroup, out int pRevisedUpdateRate, ref Guid riid,
            out object ppUnk);
        void GetErrorString(int dwError, int dwLocale, out string ppString);
        void RemoveGroup(int hServerGroup, int bForce);
    }

    public interface IOPCItemMgt
    {
        void AddItems(int dwCount, OPCITEMDEF[] pItemArray, out IntPtr ppAddResults, out IntPtr ppErrors);
        void RemoveItems(int dwCount, int[] phServer, out IntPtr ppErrors);
    }

    public interface IOPCGroupStateMgt
    {
        void SetState(IntPtr pRequestedUpdateRate, out int pRevisedUpdateRate, IntPtr pActive, IntPtr pTimeBias,
            IntPtr pPercentDeadband, IntPtr pLCID, IntPtr phClientGroup);
    }

    public interface IOPCAsyncIO2
    {
        void Read(int dwCount, int[] phServer, int dwTransactionID, out int pdwCancelID, out IntPtr ppErrors);
        void Write(int dwCount, int[] phServer, object[] pItemValues, int dwTransactionID, out int pdwCancelID,
            out IntPtr ppErrors);
    }

    public interface IOPCDataCallback
    {
        void OnDataChange(int dwTransid, int hGroup, int hrMasterquality, int hrMastererror, int dwCount,
            int[] phClientItems, object[] pvValues, short[] pwQualities, FILETIME[] pftTimeStamps, int[] pErrors);
        void OnReadComplete(int dwTransid, int hGroup, int hrMasterquality, int hrMastererror, int dwCount,
            int[] phClientItems, object[] pvValues, short[] pwQualities, FILETIME[] pftTimeStamps, int[] pErrors);
        void OnWriteComplete(int dwTransid, int hGroup, int hrMastererr, int dwCount, int[] pClienthandles,
            int[] pErrors);
        void OnCancelComplete(int dwTransid, int hGroup);
    }
}

namespace OpcRcw.Comn
{
    public interface IConnectionPoint
    {
        void Advise(object pUnkSink, out int pdwCookie);
        void Unadvise(int dwCookie);
    }

    public interface IConnectionPointContainer
    {
        void FindConnectionPoint(ref Guid riid, out IConnectionPoint ppCP);
    }
}
