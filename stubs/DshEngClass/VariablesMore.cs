// Stand-in for the vendor's GEM engine (part: variable values from numbers and text, array and list sizes).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;

#pragma warning disable 0414 // the debug counter fields only count constructions

namespace DshEngClass
{
    public abstract partial class DshVariable
    {
        /// <summary>Range-checks value bytes of the variable's format and makes them its value:
        /// 0, -2 below min, -3 above max, -1 unknown id, list variable or unusable value.</summary>
        int store(byte[] b)
        {
            if (def == null || def.Format == SecsItem.L || b == null) return DshEngine.E_PARAM;
            int fmt = def.Format;
            if (fmt != SecsItem.A && fmt != SecsItem.BOOLEAN)
            {
                int es = SecsItem.ElementSize(fmt);
                if (b.Length % es != 0) return DshEngine.E_PARAM;
                for (int off = 0; off < b.Length; off += es)
                {
                    double x = SecsItem.ElementDouble(fmt, b, off);
                    if (def.Min != null && x < SecsItem.ElementDouble(fmt, def.Min, 0)) return -2;
                    if (def.Max != null && x > SecsItem.ElementDouble(fmt, def.Max, 0)) return -3;
                }
            }
            byte[] old;
            lock (eng.sync) { old = def.Data; def.Data = b; }
            eng.value_changed(def, old);
            return 0;
        }

        byte[] bytes_of(string text)
        {
            if (def == null) return null;
            try { return SecsItem.ValueBytes(def.Format, text); }
            catch (Exception e) when (e is FormatException || e is OverflowException) { return null; }
        }

        static string number_text(int format, long v)
        {
            return format == SecsItem.BOOLEAN ? (v != 0 ? "1" : "0") : v.ToString(CultureInfo.InvariantCulture);
        }

        /// <summary>One value from a number, in the variable's format (A: its decimal text).</summary>
        public int set_value(uint v) { return def == null ? DshEngine.E_PARAM : store(bytes_of(number_text(def.Format, v))); }
        public int set_value(int v) { return def == null ? DshEngine.E_PARAM : store(bytes_of(number_text(def.Format, v))); }

        /// <summary>The value from text: A as it is, other formats as blank-separated elements.</summary>
        public int set_value(string v) { return store(bytes_of(v ?? "")); }

        /// <summary>Makes the value hold n elements (A: n characters), keeping the first ones and padding with zeros (A: blanks).</summary>
        public int resize_array(int n)
        {
            if (def == null || def.Format == SecsItem.L || n < 0) return DshEngine.E_PARAM;
            int es = SecsItem.ElementSize(def.Format);
            lock (eng.sync)
            {
                var b = new byte[n * es];
                Buffer.BlockCopy(def.Data, 0, b, 0, Math.Min(b.Length, def.Data.Length));
                if (def.Format == SecsItem.A) for (int i = def.Data.Length; i < b.Length; i++) b[i] = (byte)' ';
                def.Data = b;
            }
            eng.backup_var(def);
            return 0;
        }

        /// <summary>Sets how many members a list variable may hold; members past it are dropped.</summary>
        public int resize_L_VidList(int max)
        {
            if (def == null || def.Format != SecsItem.L || max < 0) return DshEngine.E_PARAM;
            lock (eng.sync)
            {
                eng.list_capacity[def.Id] = max;
                if (def.Members.Length > max) def.Members = def.Members.Take(max).ToArray();
            }
            eng.backup_var(def);
            return 0;
        }

        /// <summary>The list's members become the first count of vids (known variables, within the list's size).</summary>
        public int set_L_VidList(uint[] vids, int count)
        {
            if (def == null || def.Format != SecsItem.L || vids == null || count < 0 || count > vids.Length) return DshEngine.E_PARAM;
            lock (eng.sync)
            {
                if (count > capacity() || vids.Take(count).Any(v => !member_ok(v))) return DshEngine.E_PARAM;
                def.Members = vids.Take(count).ToArray();
            }
            eng.backup_var(def);
            return 0;
        }

        /// <summary>Member index becomes vid; index may be at most the member count (then it is appended).</summary>
        public int set_L_VidList(uint vid, int index)
        {
            if (def == null || def.Format != SecsItem.L || index < 0) return DshEngine.E_PARAM;
            lock (eng.sync)
            {
                if (index >= capacity() || index > def.Members.Length || !member_ok(vid)) return DshEngine.E_PARAM;
                var m = def.Members.ToList();
                if (index == m.Count) m.Add(vid); else m[index] = vid;
                def.Members = m.ToArray();
            }
            eng.backup_var(def);
            return 0;
        }

        int capacity() { int c; return eng.list_capacity.TryGetValue(def.Id, out c) ? c : int.MaxValue; }

        /// <summary>A known variable that does not contain this list (no cycles).</summary>
        bool member_ok(uint vid)
        {
            VarDef v;
            return eng.vars.TryGetValue(vid, out v) && !contains(vid, def.Id, new HashSet<uint>());
        }

        bool contains(uint vid, uint target, HashSet<uint> seen)
        {
            if (vid == target) return true;
            VarDef v;
            if (!seen.Add(vid) || !eng.vars.TryGetValue(vid, out v)) return false;
            return v.Members.Any(m => contains(m, target, seen));
        }
    }

    public partial class DshEC { readonly int dbg = DshDebug.on_new(typeof(DshEC)); }
    public partial class DshSV { readonly int dbg = DshDebug.on_new(typeof(DshSV)); }
    public partial class DshDV { readonly int dbg = DshDebug.on_new(typeof(DshDV)); }
    public partial class DshV { readonly int dbg = DshDebug.on_new(typeof(DshV)); }

    public partial class DshEngine
    {
        /// <summary>Largest member count of list variables resized by resize_L_VidList.</summary>
        internal readonly Dictionary<uint, int> list_capacity = new Dictionary<uint, int>();

        /// <summary>After a variable's value changed: limit monitoring and the backup of its kind.</summary>
        internal void value_changed(VarDef v, byte[] old)
        {
            check_limits(v, old);
            backup_var(v);
        }

        /// <summary>Writes the backup of the variable's kind (EC, SV, DV; V variables have none).</summary>
        internal void backup_var(VarDef v) { if (v.Kind != "V") write_backup(v.Kind); }
    }
}
