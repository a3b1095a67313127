// Stand-in for the PLC "Steuerung1" behind the OPC DA server "RenneTo.IBHOPC.DA.1", a device that cannot
// be had here: its memory words MW<n>, 16-bit unsigned, 0 at start, each with the time of its last change.
using System;
using System.Collections.Generic;
using System.Globalization;
using static RenneTo.IBHOPC.OpcServer;

namespace RenneTo.IBHOPC
{
    class Word
    {
        internal ushort Value;
        internal long Changed = Plc.Started;
    }

    static class Plc
    {
        internal const string Name = "Steuerung1";
        internal static readonly long Started = DateTime.UtcNow.ToFileTimeUtc();
        internal static readonly Dictionary<int, Word> Words = new Dictionary<int, Word>();

        // Finds the word that an item ID "<plc>.<address>" names, or gives the code of what is wrong with it.
        internal static int Find(string itemId, out Word word)
        {
            word = null;
            int dot = itemId.IndexOf('.');
            if (dot < 0 || itemId.Substring(0, dot) != Name) return OPC_E_UNKNOWNITEMID;
            string address = itemId.Substring(dot + 1);
            int n;
            if (!address.StartsWith("MW", StringComparison.Ordinal)
                || !int.TryParse(address.Substring(2), NumberStyles.None, CultureInfo.InvariantCulture, out n))
                return OPC_E_INVALIDITEMID;
            lock (Words)
                if (!Words.TryGetValue(n, out word)) Words.Add(n, word = new Word());
            return S_OK;
        }

        // Converts the value to the word's type, VT_UI2, and stores it.
        internal static int Write(Word word, object value)
        {
            ushort number;
            try
            {
                number = Convert.ToUInt16(value, CultureInfo.InvariantCulture);
            }
            catch (OverflowException)
            {
                return DISP_E_OVERFLOW;
            }
            catch (Exception)
            {
                return DISP_E_TYPEMISMATCH;
            }
            lock (Words)
                if (word.Value != number)
                {
                    word.Value = number;
                    word.Changed = DateTime.UtcNow.ToFileTimeUtc();
                }
            return S_OK;
        }
    }
}
