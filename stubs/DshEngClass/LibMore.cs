// Stand-in for the vendor's GEM engine (part: helper functions, item writing, constants and C structures).
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Runtime.InteropServices;

namespace DshEngClass
{
    public static partial class DshLib
    {
        /// <summary>SECS-II format codes (DSJD_LONG is the list format).</summary>
        public const int DSJD_LONG = SecsItem.L, DSJD_BYTE = SecsItem.B, DSJD_BOOLEAN = SecsItem.BOOLEAN, DSJD_STRING = SecsItem.A,
                         DSJD_I8 = SecsItem.I8, DSJD_I1 = SecsItem.I1, DSJD_I2 = SecsItem.I2, DSJD_I4 = SecsItem.I4,
                         DSJD_F8 = SecsItem.F8, DSJD_F4 = SecsItem.F4, DSJD_U8 = SecsItem.U8, DSJD_U1 = SecsItem.U1,
                         DSJD_U2 = SecsItem.U2, DSJD_U4 = SecsItem.U4;

        /// <summary>Object windows, numbered EC 0, SV, DV, V, TRACE, LIMIT, CE, RP, AL, PP, FPP, RCP, CAR, SUBST, TERM_MSG, CJ, PRJ 16.</summary>
        public enum FORM_TYPES { FT_PRJ = 16 }

        /// <summary>Material format of a process job (E40 MF: 13 carriers, 14 substrates; others 15).</summary>
        public enum PRJ_MF_TYPES { PMF_CARRIER = 13, PMF_MATERIAL = 14, PMF_OTHERS = 0 }

        /// <summary>Process job limits: carriers per job, material ids per job, material ids of one carrier's worth.</summary>
        public enum PRJ_MAX { PRJ_MAX_CARID = 16, PRJ_MAX_MID = 50, PRJ_MAX_MIDDATA = 25 }

        /// <summary>The acknowledge beep.</summary>
        public static void BeepAccept()
        {
            try { Console.Beep(); } catch (Exception e) when (e is PlatformNotSupportedException || e is System.IO.IOException || e is InvalidOperationException) { }
        }

        static readonly Dictionary<int, Stopwatch> timers = new Dictionary<int, Stopwatch>();

        public static void StartPerformanceTimer(int no)
        {
            lock (timers) timers[no] = Stopwatch.StartNew();
        }

        /// <summary>Seconds since StartPerformanceTimer(no); 0 for a timer never started.</summary>
        public static float StopPerformanceTimer(int no)
        {
            Stopwatch w;
            lock (timers) { if (!timers.TryGetValue(no, out w)) return 0f; timers.Remove(no); }
            w.Stop();
            return (float)w.Elapsed.TotalSeconds;
        }
    }

    public static partial class HSMS
    {
        /// <summary>Capacity of each buffer being written, from D_InitItemPut.</summary>
        static readonly Dictionary<IntPtr, int> put_capacity = new Dictionary<IntPtr, int>();

        /// <summary>Starts writing items into m.buffer, whose capacity is m.length; m.length then counts the bytes written.</summary>
        public static void D_InitItemPut(ref DSHMSG m)
        {
            lock (put_capacity) put_capacity[m.buffer] = Math.Max(m.length, 0);
            m.length = 0;
        }

        /// <summary>Forgets a buffer written with D_InitItemPut once its message is sent.</summary>
        internal static void end_put(IntPtr buffer) { lock (put_capacity) put_capacity.Remove(buffer); }

        /// <summary>Appends one item: format 0 a list header of count members (data unused), else count elements
        /// read from data in this machine's byte order. 0, or -1 when it does not fit or the format is unknown.</summary>
        public static int D_PutItem(ref DSHMSG m, int format, IntPtr data, int count)
        {
            if (!SecsItem.IsFormat(format) || count < 0) return DshEngine.E_PARAM;
            byte[] d = null;
            if (format != SecsItem.L)
            {
                if (data == IntPtr.Zero && count > 0) return DshEngine.E_PARAM;
                d = new byte[count * SecsItem.ElementSize(format)];
                if (d.Length > 0) Marshal.Copy(data, d, 0, d.Length);
            }
            return put(ref m, format, count, d);
        }

        /// <summary>Appends one item from text: A as count characters (cut or blank-padded), other formats as
        /// the first count blank-separated elements, format 0 a list header.</summary>
        public static int D_PutItem(ref DSHMSG m, int format, string data, int count)
        {
            if (!SecsItem.IsFormat(format) || count < 0) return DshEngine.E_PARAM;
            if (format == SecsItem.L) return put(ref m, format, count, null);
            byte[] d;
            try
            {
                d = format == SecsItem.A ? SecsItem.ValueBytes(SecsItem.A, (data ?? "").PadRight(count).Substring(0, count))
                                         : SecsItem.ValueBytes(format, data);
            }
            catch (Exception e) when (e is FormatException || e is OverflowException) { return DshEngine.E_PARAM; }
            int es = SecsItem.ElementSize(format);
            if (format != SecsItem.A)
            {
                if (d.Length < count * es) return DshEngine.E_PARAM;
                Array.Resize(ref d, count * es);
            }
            return put(ref m, format, count, d);
        }

        static int put(ref DSHMSG m, int format, int count, byte[] data)
        {
            int cap;
            lock (put_capacity) if (m.buffer == IntPtr.Zero || !put_capacity.TryGetValue(m.buffer, out cap)) return DshEngine.E_PARAM;
            byte[] item;
            if (format == SecsItem.L)
            {
                int nb = count > 0xFFFF ? 3 : count > 0xFF ? 2 : 1;
                item = new byte[1 + nb];
                item[0] = (byte)(nb);
                for (int i = 0; i < nb; i++) item[1 + i] = (byte)(count >> (8 * (nb - 1 - i)));
            }
            else item = SecsItem.Raw(format, data).Encode();
            if (m.length < 0 || m.length + item.Length > cap) return DshEngine.E_PARAM;
            Marshal.Copy(item, 0, m.buffer + m.length, item.Length);
            m.length += item.Length;
            return 0;
        }

        /// <summary>Bytes of one element of a format (0 for a list), -1 for an unknown format.</summary>
        public static int D_GetItemCodeSize(int format) { return SecsItem.IsFormat(format) ? SecsItem.ElementSize(format) : -1; }
    }

    /// <summary>SVIDs of the load port status variables (equip.cnf).</summary>
    public static partial class SVID
    {
        public const int VAR_TRANSFER_STATUS = 8199, VAR_PORT = 8200, VAR_CAR_ID = 8201, VAR_CAR_ID_STATUS = 8202,
                         VAR_SLOTMAP_STATUS = 8203, VAR_PORT_ASSOCIATION_STATUS = 8204, VAR_CARRIER_ACCESSING_STATUS = 8205;
    }

    /// <summary>CEIDs of the load sequence events (equip.cnf).</summary>
    public static partial class CEID
    {
        public const int CE_ReadyToLoad = 15600, CE_LoadTransferBlocked = 15792, CE_LoadMaterialArrived = 15793,
                         CE_LoadWaitingForHost = 15794, CE_LoadAssociated = 15795, CE_IdVerifyOK = 15796, CE_OpenFoup = 15797,
                         CE_SlotMapVerifyOK = 15798, CE_SubstAtSource = 15799, CE_SubstOccupied = 15800;
    }

    /// <summary>E87 load port association state.</summary>
    public static partial class ASSOCIATION_STATE { public const int NOT_ASSOCIATED = 0, ASSOCIATED = 1; }
    /// <summary>E87 carrier ID status.</summary>
    public static partial class CARRIER_ID_STATUS { public const int ID_NOT_READ = 0; }
    /// <summary>E87 slot map status.</summary>
    public static partial class SLOTMAP_STATUS { public const int READ_NOT_EXECUTED = 0; }
    /// <summary>E87 carrier accessing status.</summary>
    public static partial class CARRIER_ACCESSING_STATUS { public const int CA_NOT_ACCESSED = 0; }

    public enum TRACT_PARA_TYPE { SPT_STRING, SPT_INT, SPT_CODE, SPT_ASCII, SPT_BOOLEAN, SPT_FLOAT }

    public enum TRTC_ATTR_HOST_INFO { ADDR_OF_DEST, ADDR_OF_SOURCE, BCMD, ADDR_OF_CARRIER, ADDR_OF_SUBST, EQUIPMENT_NO, PRIORITY, STATION_NO, CONTENT_MAP, SLOT_MAP }

    // C structures of the engine's native interface: strings are ANSI pointers, lists are arrays of pointers.

    [StructLayout(LayoutKind.Sequential)] public struct TERR_INFO { public int errcode; public IntPtr errtext; }
    [StructLayout(LayoutKind.Sequential)] public struct TPP_INFO { public IntPtr ppid; public IntPtr ppbody; }
    [StructLayout(LayoutKind.Sequential)]
    public struct TRTC_INFO { public IntPtr rtcid; public int expo_count; public int q_time; public int id_status; public int alloc_status; public IntPtr location; public IntPtr rtc_type; }
    [StructLayout(LayoutKind.Sequential)] public struct TRACT_INFO { public int opid; public IntPtr objspec; public IntPtr action; public int sp_count; public IntPtr sp_list; }
    [StructLayout(LayoutKind.Sequential)] public struct TRACT_PARA { public IntPtr sp_name; public TRACT_PARA_TYPE sp_index; public IntPtr sp_val; }
    [StructLayout(LayoutKind.Sequential)]
    public struct TRACT_ERR_INFO { public int svcack; public int linkid; public int sp_count; public IntPtr sp_list; public int err_count; public IntPtr err_list; }
    [StructLayout(LayoutKind.Sequential)]
    public struct TS3F35_INFO
    {
        public IntPtr jobaction; public IntPtr podid; public int attr_count; public IntPtr attr_list;
        public int remove_inst_count; public IntPtr remove_inst_list; public int place_inst_count; public IntPtr place_inst_list;
    }
    [StructLayout(LayoutKind.Sequential)] public struct TS3F36_ERR_INFO { public int rpmack; public int err_count; public IntPtr err_list; }
    [StructLayout(LayoutKind.Sequential)] public struct TRTC_ATTR_INFO { public IntPtr attrid; public TRTC_ATTR_HOST_INFO attr_index; public IntPtr attrdata; }
    [StructLayout(LayoutKind.Sequential)] public struct TRTC_REMOVE_INST_INFO { public IntPtr ret_id; public IntPtr inst; public int attr_count; public IntPtr attr_list; }
    [StructLayout(LayoutKind.Sequential)] public struct TRTC_PLACE_INST_INFO { public IntPtr ret_id; public IntPtr inst; }
    [StructLayout(LayoutKind.Sequential)] public struct TPACT_CONTENTMAP { public int count; public IntPtr slotid; }
    [StructLayout(LayoutKind.Sequential)] public struct TPACT_SLOTMAP { public int count; public IntPtr slotmap; }
    [StructLayout(LayoutKind.Sequential)] public struct TPACT_INFO { }
    [StructLayout(LayoutKind.Sequential)] public struct TS14F19_INFO { }
    [StructLayout(LayoutKind.Sequential)] public struct TGSV_PARA { }
}
