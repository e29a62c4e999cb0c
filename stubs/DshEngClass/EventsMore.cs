// Stand-in for the vendor's GEM engine (part: event, report and alarm details, the other send overloads).
using System;
using System.Linq;
using System.Threading;

#pragma warning disable 0414 // the debug counter fields only count constructions

namespace DshEngClass
{
    public partial class DshCE
    {
        readonly int dbg = DshDebug.on_new(typeof(DshCE));

        /// <summary>Whether the event's report is sent, as of set_ceid or set_enabled (a field: set_enabled is a method).</summary>
        public bool enabled;

        /// <summary>Brings the fields that mirror the event's definition up to date; set_ceid calls it.</summary>
        internal void sync_fields() { enabled = def != null && def.Enabled; }

        /// <summary>Enables or disables the event's report (S6F11 of a disabled event is refused).</summary>
        public int set_enabled(bool on)
        {
            if (def == null) return DshEngine.E_PARAM;
            lock (eng.sync) def.Enabled = on;
            sync_fields();
            eng.write_backup("CE");
            return 0;
        }

        public int rp_count { get { lock (eng.sync) return def == null ? 0 : def.Rpids.Count; } }
        public uint[] rpid_list { get { lock (eng.sync) return def == null ? new uint[0] : def.Rpids.ToArray(); } }

        public string[] rpname_list
        {
            get
            {
                if (def == null) return new string[0];
                lock (eng.sync) return def.Rpids.Select(r => { var rp = eng.cfg.Rps.FirstOrDefault(x => x.Id == r); return rp == null ? "" : rp.Name; }).ToArray();
            }
        }
    }

    public partial class DshReport
    {
        readonly int dbg = DshDebug.on_new(typeof(DshReport));
        static DshEngine eng { get { return DshEngine.current; } }

        public uint rpid { get { return def == null ? 0 : def.Id; } }
        public int v_count { get { return def == null ? 0 : def.Vids.Count; } }
        public uint[] vid_list { get { return def == null ? new uint[0] : def.Vids.ToArray(); } }

        public string[] vname_list
        {
            get
            {
                if (def == null) return new string[0];
                return def.Vids.Select(v => { var d = eng.get_var(v); return d == null ? "" : d.Name; }).ToArray();
            }
        }

        public int id_count { get { return eng == null ? 0 : eng.cfg.Rps.Count; } }

        public int get_id_list(uint[] ids, string[] names, int max)
        {
            int n = 0;
            if (eng != null)
                foreach (var r in eng.cfg.Rps)
                {
                    if (n >= max || n >= ids.Length || n >= names.Length) break;
                    ids[n] = r.Id; names[n] = r.Name; n++;
                }
            return n;
        }
    }

    public partial class DshAlarm
    {
        readonly int dbg = DshDebug.on_new(typeof(DshAlarm));

        /// <summary>The alarm id and whether S5F1 of the alarm is sent, as of set_alid or set_enabled (fields: set_alid
        /// and set_enabled are methods).</summary>
        public uint alid;
        public bool enabled;

        /// <summary>Chooses the alarm (the constructor with an id calls it).</summary>
        public void set_alid(uint alid)
        {
            def = DshEngine.current == null ? null : DshEngine.current.cfg.Als.FirstOrDefault(a => a.Id == alid);
            this.alid = def == null ? 0 : def.Id;
            enabled = def != null && def.Enabled;
        }

        public bool valid { get { return def != null; } }
        /// <summary>ALCD with bit 8 set while the alarm is on.</summary>
        public byte alcd { get { return def == null ? (byte)0 : (byte)(def.On ? def.Alcd | 0x80 : def.Alcd & 0x7F); } }
        public string altx { get { return def == null ? "" : def.Altx; } }
        /// <summary>S5F1 of a disabled alarm is refused.</summary>
        public void set_enabled(bool on) { if (def != null) { def.Enabled = on; enabled = on; } }
        /// <summary>CEIDs reported when the alarm is set and cleared; uint.MaxValue when none.</summary>
        public uint ce_on { get { return def == null ? uint.MaxValue : def.SetCe; } }
        public uint ce_off { get { return def == null ? uint.MaxValue : def.ClearCe; } }
        public bool on_off { get { return def != null && def.On; } }
        public int id_count { get { return DshEngine.current == null ? 0 : DshEngine.current.cfg.Als.Count; } }
    }

    public partial class DshS6F11Send
    {
        readonly int dbg = DshDebug.on_new(typeof(DshS6F11Send));

        /// <summary>No event chosen: send_wait(ceid) and send(ceid, cb, upara) name it.</summary>
        public DshS6F11Send() : this(0u) { }

        /// <summary>Sends the event ceid on an engine thread; cb gets the end status.</summary>
        public int send(uint ceid, DshCallback.callback_s6f11 cb, uint upara)
        {
            int ei = check(ceid);
            if (ei < 0) return ei;
            new Thread(() => cb(send_wait(ceid), ceid, upara)) { IsBackground = true, Name = "S6F11" }.Start();
            return 0;
        }
    }

    public partial class DshCeContent { readonly int dbg = DshDebug.on_new(typeof(DshCeContent)); }
    public partial class DshPP { readonly int dbg = DshDebug.on_new(typeof(DshPP)); }

    public partial class DshS5F1Send
    {
        readonly int dbg = DshDebug.on_new(typeof(DshS5F1Send));

        /// <summary>No alarm chosen: send_wait(alid, alcd) names it.</summary>
        public DshS5F1Send() : this(0u) { }
    }
}
