// Stand-in for the engine's helpers, format constants, and the host-message decode and response classes.
using System;
using System.Runtime.InteropServices;

namespace DshEngClass
{
    public static partial class DshLib
    {
        /// <summary>One value (an A string whole, a list as its member count) as text.</summary>
        public static string ptr_to_string(IntPtr data, int format)
        {
            if (data == IntPtr.Zero) return "";
            if (format == SecsItem.A) return Marshal.PtrToStringAnsi(data);
            if (format == SecsItem.L) return Marshal.ReadInt32(data).ToString();
            return DshPtrToFmtDataString(data, format, 1);
        }

        /// <summary>size elements of a format as text.</summary>
        public static string DshPtrToFmtDataString(IntPtr data, int format, int size)
        {
            if (data == IntPtr.Zero) return "";
            if (format == SecsItem.A) return Marshal.PtrToStringAnsi(data);
            if (format == SecsItem.L) return Marshal.ReadInt32(data).ToString();
            if (!SecsItem.IsFormat(format) || size <= 0) return "";
            var b = new byte[size * SecsItem.ElementSize(format)];
            Marshal.Copy(data, b, 0, b.Length);
            return SecsItem.ValuesText(format, b, size);
        }

        /// <summary>Text to data of a format in memory from the COM task allocator; IntPtr.Zero when the text
        /// does not fit the format.</summary>
        public static IntPtr StringToFormatData(string text, int format)
        {
            if (format == SecsItem.A) return Marshal.StringToCoTaskMemAnsi(text ?? "");
            byte[] b;
            try { b = SecsItem.ValueBytes(format, text); }
            catch (Exception e) when (e is FormatException || e is OverflowException) { return IntPtr.Zero; }
            if (b.Length == 0) return IntPtr.Zero;
            var p = Marshal.AllocCoTaskMem(b.Length);
            Marshal.Copy(b, 0, p, b.Length);
            return p;
        }

        public static string LeftPad(string s, int width) { return (s ?? "").PadLeft(width); }

        public static void DshFreeMessage(ref DSHMSG m) { DshEngine.free_message(ref m); }
    }

    public static partial class HSMS
    {
        public const int SECS2_FMT_LIST = SecsItem.L;
        public static string get_ic_name(int format) { return SecsItem.FormatName(format); }
    }

    /// <summary>SECS-II format codes and the reserved-id slots of set_reserved_*.</summary>
    public static partial class DV
    {
        public const int BO = SecsItem.BOOLEAN, A = SecsItem.A, I1 = SecsItem.I1, I2 = SecsItem.I2, I4 = SecsItem.I4, I8 = SecsItem.I8,
                         U1 = SecsItem.U1, U2 = SecsItem.U2, U4 = SecsItem.U4, U8 = SecsItem.U8, F4 = SecsItem.F4, F8 = SecsItem.F8;
        public const int RET_OK = 0;
        public const int CEX_RSV_COMMUNICATING = 0, CEX_COMMUNICATING = 2;
        public const int ECX_RSV_MDLN = 0, ECX_MDLN = 1, ECX_RSV_SOFTREV = 1, ECX_SOFTREV = 2;
        public const int SVX_RSV_CLOCK = 0, SVX_CLOCK = 8192, SVX_RSV_COMMUNICATING = 1, SVX_COMMUNICATING = 8193;
    }

    /// <summary>A process program: S7F3 (PPID, PPBODY) decoded and kept by the engine.</summary>
    public partial class DshPP : IDisposable
    {
        public string ppid = "";
        public string ppbody = "";

        public void Dispose() { DshDebug.on_dispose(GetType()); }

        /// <summary>0, or -1 when the body is not L[2] of PPID and PPBODY.</summary>
        public int decode(ref DSHMSG msg)
        {
            var b = DshEngine.body_of(ref msg);
            if (b == null || b.Format != SecsItem.L || b.Count != 2 || b[0].Format != SecsItem.A || b[1].Format == SecsItem.L) return DshEngine.E_PARAM;
            ppid = b[0].Text;
            ppbody = b[1].Format == SecsItem.A || b[1].Format == SecsItem.B ? b[1].Text : b[1].ValueText();
            return 0;
        }

        /// <summary>Stores the process program under its PPID.</summary>
        public int set()
        {
            if (DshEngine.current == null || ppid == "") return DshEngine.E_PARAM;
            lock (DshEngine.current.sync) DshEngine.current.pp_store[ppid] = ppbody;
            DshEngine.current.write_backup("PP");
            return 0;
        }
    }

    public partial class DshS7F4Response
    {
        public int response(uint trid, int ackc7) { return DshEngine.current.reply(trid, 4, SecsItem.Binary((byte)ackc7)); }
    }

    /// <summary>A terminal message: S10F3 (TID, TEXT).</summary>
    public partial class DshTermMsg
    {
        public int tid;
        public string text = "";

        public int decode(ref DSHMSG msg)
        {
            var b = DshEngine.body_of(ref msg);
            if (b == null || b.Format != SecsItem.L || b.Count != 2 || b[0].Format == SecsItem.L || b[1].Format != SecsItem.A) return DshEngine.E_PARAM;
            try { tid = (int)b[0].ToLong(); } catch (FormatException) { return DshEngine.E_PARAM; }
            text = b[1].Text;
            return 0;
        }
    }

    public partial class DshS10F4Response
    {
        public int response(uint trid, int ackc10) { return DshEngine.current.reply(trid, 4, SecsItem.Binary((byte)ackc10)); }
    }
}
