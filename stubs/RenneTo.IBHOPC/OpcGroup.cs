// Stand-in for a group of the OPC DA server "RenneTo.IBHOPC.DA.1", a server that cannot be had here.
// It holds items of the PLC "Steuerung1", reads and writes them asynchronously and sends the data
// changes while it is active. Each callback comes from another thread, after the call that caused it
// has returned (that call holds the lock that the callback's thread waits for).
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using System.Threading;
using OpcRcw.Comn;
using OpcRcw.Da;
using FILETIME = OpcRcw.Da.FILETIME;
using static RenneTo.IBHOPC.OpcServer;

namespace RenneTo.IBHOPC
{
    class Item
    {
        internal int ClientHandle;
        internal bool Active;
        internal Word Word;
        internal ushort? Sent;
    }

    class OpcGroup : IOPCItemMgt, IOPCGroupStateMgt, IOPCAsyncIO2, IConnectionPointContainer, IConnectionPoint
    {
        const short OPC_QUALITY_GOOD = 192;

        readonly Dictionary<int, Item> items = new Dictionary<int, Item>();
        readonly Timer timer;
        int clientHandle, lastItemHandle, lastCancelId, cookie;
        bool active;
        IOPCDataCallback sink;

        internal int UpdateRate;

        internal OpcGroup(int clientHandle, int updateRate)
        {
            this.clientHandle = clientHandle;
            UpdateRate = updateRate;
            timer = new Timer(_ => Send(0, false,
                () => active && sink != null ? items.Values.Where(i => i.Active && i.Sent != i.Word.Value).ToList() : new List<Item>()));
        }

        /// <summary>
        /// szAccessPath, vtRequestedDataType and the blob are ignored here, so every value goes out
        /// as a ushort. An OPC DA server converts values to the requested type and rejects an item
        /// whose type it cannot supply.
        /// </summary>
        public void AddItems(int dwCount, OPCITEMDEF[] pItemArray, out IntPtr ppAddResults, out IntPtr ppErrors)
        {
            var results = new OPCITEMRESULT[dwCount];
            var errors = new int[dwCount];
            lock (items)
                for (int i = 0; i < dwCount; i++)
                {
                    Word word;
                    errors[i] = Plc.Find(pItemArray[i].szItemID, out word);
                    if (errors[i] != S_OK) continue;
                    results[i].hServer = ++lastItemHandle;
                    items.Add(lastItemHandle,
                        new Item { ClientHandle = pItemArray[i].hClient, Active = pItemArray[i].bActive != 0, Word = word });
                }
            ppAddResults = ToTaskMem(results);
            ppErrors = ToTaskMem(errors);
        }

        public void RemoveItems(int dwCount, int[] phServer, out IntPtr ppErrors)
        {
            lock (items)
                foreach (int i in Find(dwCount, phServer, out ppErrors)) items.Remove(phServer[i]);
        }

        /// <summary>
        /// pTimeBias, pPercentDeadband and pLCID are ignored here, unlike an OPC DA group, which
        /// keeps each as part of its state. No deadband filters the changes that the timer sends.
        /// </summary>
        public void SetState(IntPtr pRequestedUpdateRate, out int pRevisedUpdateRate, IntPtr pActive, IntPtr pTimeBias,
            IntPtr pPercentDeadband, IntPtr pLCID, IntPtr phClientGroup)
        {
            lock (items)
            {
                if (pRequestedUpdateRate != IntPtr.Zero) UpdateRate = Math.Max(Marshal.ReadInt32(pRequestedUpdateRate), MinUpdateRate);
                if (phClientGroup != IntPtr.Zero) clientHandle = Marshal.ReadInt32(phClientGroup);
                pRevisedUpdateRate = UpdateRate;
                SetActive(pActive == IntPtr.Zero ? active : Marshal.ReadInt32(pActive) != 0);
            }
        }

        // On activation every active item is sent once; after that only those whose value changed.
        internal void SetActive(bool on)
        {
            lock (items)
            {
                if (on && !active)
                    foreach (Item item in items.Values) item.Sent = null;
                active = on;
                timer.Change(on ? 0 : Timeout.Infinite, on ? UpdateRate : Timeout.Infinite);
            }
        }

        public void Read(int dwCount, int[] phServer, int dwTransactionID, out int pdwCancelID, out IntPtr ppErrors)
        {
            lock (items)
            {
                if (sink == null) throw Error(CONNECT_E_NOCONNECTION);
                List<Item> read = Find(dwCount, phServer, out ppErrors).Select(i => items[phServer[i]]).ToList();
                pdwCancelID = ++lastCancelId;
                ThreadPool.QueueUserWorkItem(_ => Send(dwTransactionID, true, () => read));
            }
        }

        public void Write(int dwCount, int[] phServer, object[] pItemValues, int dwTransactionID, out int pdwCancelID,
            out IntPtr ppErrors)
        {
            lock (items)
            {
                if (sink == null) throw Error(CONNECT_E_NOCONNECTION);
                List<int> found = Find(dwCount, phServer, out ppErrors);
                List<Item> written = found.Select(i => items[phServer[i]]).ToList();
                object[] values = found.Select(i => pItemValues[i]).ToArray();
                pdwCancelID = ++lastCancelId;
                ThreadPool.QueueUserWorkItem(_ =>
                {
                    IOPCDataCallback to;
                    int n = written.Count;
                    var handles = new int[n];
                    var errors = new int[n];
                    lock (items)
                    {
                        to = sink;
                        for (int i = 0; i < n; i++)
                        {
                            handles[i] = written[i].ClientHandle;
                            errors[i] = Plc.Write(written[i].Word, values[i]);
                        }
                    }
                    if (to != null && n > 0)
                        to.OnWriteComplete(dwTransactionID, clientHandle, errors.Any(e => e != S_OK) ? S_FALSE : S_OK, n, handles, errors);
                });
            }
        }

        public void FindConnectionPoint(ref Guid riid, out IConnectionPoint ppCP)
        {
            if (riid != typeof(IOPCDataCallback).GUID) throw Error(CONNECT_E_NOCONNECTION);
            ppCP = this;
        }

        public void Advise(object pUnkSink, out int pdwCookie)
        {
            lock (items)
            {
                sink = (IOPCDataCallback)pUnkSink;
                pdwCookie = ++cookie;
            }
        }

        public void Unadvise(int dwCookie)
        {
            lock (items)
            {
                if (sink == null || dwCookie != cookie) throw Error(CONNECT_E_NOCONNECTION);
                sink = null;
            }
        }

        // The indexes of the handles that name an item of this group; a code for each handle goes to task memory.
        List<int> Find(int count, int[] handles, out IntPtr errors)
        {
            var found = new List<int>();
            var codes = new int[count];
            for (int i = 0; i < count; i++)
                if (items.ContainsKey(handles[i])) found.Add(i);
                else codes[i] = OPC_E_INVALIDHANDLE;
            errors = ToTaskMem(codes);
            return found;
        }

        // Sends the picked items with their values as read now, as a read's result or as a data change.
        void Send(int transactionId, bool read, Func<List<Item>> pick)
        {
            IOPCDataCallback to;
            int n;
            int[] handles;
            object[] values;
            short[] qualities;
            FILETIME[] times;
            lock (items)
                lock (Plc.Words)
                {
                    List<Item> picked = pick();
                    to = sink;
                    n = picked.Count;
                    handles = new int[n];
                    values = new object[n];
                    qualities = new short[n];
                    times = new FILETIME[n];
                    for (int i = 0; i < n; i++)
                    {
                        Word word = picked[i].Word;
                        handles[i] = picked[i].ClientHandle;
                        values[i] = word.Value;
                        // Quality is always Good and each item error is 0 in this stub, whereas an
                        // OPC DA server marks a value it could not get as bad or uncertain.
                        qualities[i] = OPC_QUALITY_GOOD;
                        times[i] = new FILETIME { dwLowDateTime = (int)word.Changed, dwHighDateTime = (int)(word.Changed >> 32) };
                        if (!read) picked[i].Sent = word.Value;
                    }
                }
            if (to == null || n == 0) return;
            if (read) to.OnReadComplete(transactionId, clientHandle, S_OK, S_OK, n, handles, values, qualities, times, new int[n]);
            else to.OnDataChange(transactionId, clientHandle, S_OK, S_OK, n, handles, values, qualities, times, new int[n]);
        }

        static IntPtr ToTaskMem<T>(T[] values)
        {
            int size = Marshal.SizeOf(typeof(T));
            IntPtr memory = Marshal.AllocCoTaskMem(Math.Max(size * values.Length, 1));
            for (int i = 0; i < values.Length; i++) Marshal.StructureToPtr(values[i], memory + i * size, false);
            return memory;
        }
    }
}
