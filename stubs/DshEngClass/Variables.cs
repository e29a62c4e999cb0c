// Stand-in for the engine's variable classes (EC, SV, DV and V, which views every variable).
using System;
using System.Linq;
using System.Runtime.InteropServices;

namespace DshEngClass
{
    /// <summary>One variable as the application sees it: value, nominal, min and max are engine-owned copies made
    /// at construction, set_id and refresh; the typed get_value reads the current value.</summary>
    public abstract partial class DshVariable : IDisposable
    {
        readonly string kind;
        VarDef def;
        IntPtr p_nominal, p_min, p_max;

        /// <summary>The value copied at construction, set_id and refresh (fields: set_id and set_value are methods).</summary>
        public IntPtr value;
        public uint id;

        protected DshVariable(string kind) { this.kind = kind; }
        protected DshVariable(string kind, uint id) : this(kind) { set_id(id); }

        ~DshVariable() { DshDebug.on_free(GetType()); free(); }

        public void Dispose() { DshDebug.on_dispose(GetType()); free(); GC.SuppressFinalize(this); }

        static DshEngine eng { get { return DshEngine.current; } }

        bool of_kind(VarDef v) { return kind == "V" || v.Kind == kind; }

        public void set_id(uint id)
        {
            var v = eng == null ? null : eng.get_var(id);
            def = v != null && of_kind(v) ? v : null;
            this.id = def == null ? 0 : def.Id;
            refresh();
        }

        public void refresh()
        {
            free();
            if (def == null) return;
            var v = eng.get_var(def.Id);
            lock (eng.sync)
            {
                value = copy_out(v.Format == SecsItem.L ? BitConverter.GetBytes(v.Members.Length) : v.Data);
                p_nominal = copy_out(v.Nominal);
                p_min = copy_out(v.Min);
                p_max = copy_out(v.Max);
            }
        }

        static IntPtr copy_out(byte[] data)
        {
            if (data == null) return IntPtr.Zero;
            // Zeros after the data end an A value and make a size-0 value read as zero.
            var p = Marshal.AllocHGlobal(data.Length + 8);
            Marshal.Copy(data.Concat(new byte[8]).ToArray(), 0, p, data.Length + 8);
            return p;
        }

        void free()
        {
            foreach (var p in new[] { value, p_nominal, p_min, p_max }) if (p != IntPtr.Zero) Marshal.FreeHGlobal(p);
            value = p_nominal = p_min = p_max = IntPtr.Zero;
        }

        public bool valid { get { return def != null; } }
        public string name { get { return def == null ? "" : def.Name; } }
        public int format { get { return def == null ? -1 : def.Format; } }
        public int size { get { lock (eng.sync) return def == null ? 0 : def.Size; } }
        public string units { get { return def == null ? "" : def.Units; } }
        public IntPtr nominal { get { return p_nominal; } }
        public IntPtr min_value { get { return p_min; } }
        public IntPtr max_value { get { return p_max; } }
        public int list_vcount { get { lock (eng.sync) return def == null ? 0 : def.Members.Length; } }
        public uint[] list_vid_list { get { lock (eng.sync) return def == null ? new uint[0] : (uint[])def.Members.Clone(); } }

        public int id_count { get { return eng == null ? 0 : eng.cfg.Vars.Count(of_kind); } }

        /// <summary>Fills the ids and names of this kind, at most max (and the arrays' length); returns how many.</summary>
        public int get_id_list(uint[] ids, string[] names, int max)
        {
            if (eng == null) return 0;
            int n = 0;
            foreach (var v in eng.cfg.Vars.Where(of_kind))
            {
                if (n >= max || n >= ids.Length || n >= names.Length) break;
                ids[n] = v.Id; names[n] = v.Name; n++;
            }
            return n;
        }

        /// <summary>0 in range, -2 below min, -3 above max, -1 unknown id or a value the format cannot hold.</summary>
        public int check_value(IntPtr data)
        {
            byte[] b;
            return check(data, out b);
        }

        int check(IntPtr data, out byte[] bytes)
        {
            bytes = null;
            if (def == null || data == IntPtr.Zero || def.Format == SecsItem.L) return DshEngine.E_PARAM;
            if (def.Format == SecsItem.A) { bytes = SecsItem.ValueBytes(SecsItem.A, Marshal.PtrToStringAnsi(data)); return 0; }
            int es = SecsItem.ElementSize(def.Format);
            bytes = new byte[Math.Max(def.Size, 1) * es];
            Marshal.Copy(data, bytes, 0, bytes.Length);
            for (int off = 0; off < bytes.Length; off += es)
            {
                double x = SecsItem.ElementDouble(def.Format, bytes, off);
                if (def.Min != null && x < SecsItem.ElementDouble(def.Format, def.Min, 0)) return -2;
                if (def.Max != null && x > SecsItem.ElementDouble(def.Format, def.Max, 0)) return -3;
            }
            return 0;
        }

        /// <summary>Sets the value from data in the variable's own format (the engine copies it).</summary>
        public int set_value(IntPtr data)
        {
            byte[] b;
            int ei = check(data, out b);
            if (ei < 0) return ei;
            byte[] old;
            lock (eng.sync) { old = def.Data; def.Data = b; }
            eng.value_changed(def, old);
            return 0;
        }

        /// <summary>Copies the current value into a caller buffer; returns the byte count, or -1.</summary>
        public int get_value(IntPtr buf)
        {
            if (def == null || buf == IntPtr.Zero) return DshEngine.E_PARAM;
            var v = eng.get_var(def.Id);
            byte[] d;
            lock (eng.sync) d = v.Format == SecsItem.L ? BitConverter.GetBytes(v.Members.Length) : (byte[])v.Data.Clone();
            Marshal.Copy(d, 0, buf, d.Length);
            if (v.Format == SecsItem.A) Marshal.WriteByte(buf, d.Length, 0);
            return d.Length;
        }

        /// <summary>-1 unknown id, -2 the value's format is not this type, 0 no value, 1 read.</summary>
        int read<T>(out T v, Func<byte[], int, T> conv, params int[] formats)
        {
            v = default(T);
            if (def == null) return DshEngine.E_PARAM;
            if (!formats.Contains(def.Format)) return -2;
            var cur = eng.get_var(def.Id);
            byte[] d;
            lock (eng.sync) d = cur.Format == SecsItem.L ? BitConverter.GetBytes(cur.Members.Length) : cur.Data;
            if (d.Length == 0 && cur.Format != SecsItem.A) return 0;
            v = conv(d, 0);
            return 1;
        }

        public int get_value(out string v) { return read(out v, (d, o) => SecsItem.ValuesText(SecsItem.A, d, d.Length), SecsItem.A); }
        public int get_value(out byte v) { return read(out v, (d, o) => d[o], SecsItem.B, SecsItem.U1); }
        public int get_value(out sbyte v) { return read(out v, (d, o) => (sbyte)d[o], SecsItem.I1); }
        public int get_value(out ushort v) { return read(out v, BitConverter.ToUInt16, SecsItem.U2); }
        public int get_value(out short v) { return read(out v, BitConverter.ToInt16, SecsItem.I2); }
        public int get_value(out uint v) { return read(out v, BitConverter.ToUInt32, SecsItem.U4, SecsItem.L); }
        public int get_value(out int v) { return read(out v, BitConverter.ToInt32, SecsItem.I4, SecsItem.L); }
        public int get_value(out ulong v) { return read(out v, BitConverter.ToUInt64, SecsItem.U8); }
        public int get_value(out long v) { return read(out v, BitConverter.ToInt64, SecsItem.I8); }
        public int get_value(out float v) { return read(out v, BitConverter.ToSingle, SecsItem.F4); }
        public int get_value(out double v) { return read(out v, BitConverter.ToDouble, SecsItem.F8); }
        public int get_value(out bool v) { return read(out v, (d, o) => d[o] != 0, SecsItem.BOOLEAN); }
    }

    public partial class DshEC : DshVariable { public DshEC() : base("EC") { } public DshEC(uint id) : base("EC", id) { } }
    public partial class DshSV : DshVariable { public DshSV() : base("SV") { } public DshSV(uint id) : base("SV", id) { } }
    public partial class DshDV : DshVariable { public DshDV() : base("DV") { } public DshDV(uint id) : base("DV", id) { } }
    public partial class DshV : DshVariable { public DshV() : base("V") { } public DshV(uint id) : base("V", id) { } }
}
