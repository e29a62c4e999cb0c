// Stand-in for the engine's collection event, report and alarm classes and their S6F11 / S5F1 sends.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using System.Threading;

namespace DshEngClass
{
    public partial class DshCE : IDisposable
    {
        public const int EC_OK = 0;
        CeDef def;
        public uint ceid;

        public DshCE() { }
        public DshCE(uint ceid) { set_ceid(ceid); }
        public void Dispose() { DshDebug.on_dispose(GetType()); }

        static DshEngine eng { get { return DshEngine.current; } }

        public void set_ceid(uint ceid)
        {
            def = eng == null ? null : eng.cfg.Ces.FirstOrDefault(c => c.Id == ceid);
            this.ceid = def == null ? 0 : ceid;
            sync_fields();
        }
        public bool valid { get { return def != null; } }
        public string name { get { return def == null ? "" : def.Name; } }
        public int id_count { get { return eng == null ? 0 : eng.cfg.Ces.Count; } }

        public int get_id_list(uint[] ids, string[] names, int max)
        {
            int n = 0;
            if (eng != null)
                foreach (var c in eng.cfg.Ces)
                {
                    if (n >= max || n >= ids.Length || n >= names.Length) break;
                    ids[n] = c.Id; names[n] = c.Name; n++;
                }
            return n;
        }

        /// <summary>The CE's linked reports with the current values of their variables; 0, or -1 for an unknown CE.</summary>
        public int get_content(out DshCeContent content)
        {
            content = new DshCeContent();
            if (def == null) return DshEngine.E_PARAM;
            content.fill(eng.event_report(def.Id));
            return EC_OK;
        }
    }

    /// <summary>A value of a report: list values hold their elements in v_L_list.</summary>
    public partial class DshV_Value
    {
        public uint vid;
        public int format;
        public int size;
        public int count;
        public IntPtr value;
        public DshV_ValueList v_L_list = new DshV_ValueList();
    }

    public partial class DshV_ValueList { public DshV_Value[] list = new DshV_Value[0]; }

    public partial class DshRpContent
    {
        public uint rpid;
        public int count;
        public DshV_Value[] v_list = new DshV_Value[0];
    }

    public partial class DshCeContent : IDisposable
    {
        public uint ceid;
        public int count;
        public DshRpContent[] rp_list = new DshRpContent[0];
        readonly List<IntPtr> memory = new List<IntPtr>();

        ~DshCeContent() { DshDebug.on_free(GetType()); free(); }
        public void Dispose() { DshDebug.on_dispose(GetType()); free(); GC.SuppressFinalize(this); }

        void free()
        {
            foreach (var p in memory) Marshal.FreeHGlobal(p);
            memory.Clear();
        }

        /// <summary>Takes the content from an S6F11 body (DATAID, CEID, reports) and the report definitions.</summary>
        internal void fill(SecsItem report)
        {
            var eng = DshEngine.current;
            ceid = (uint)report[1].ToLong();
            rp_list = report[2].Items.Select(r =>
            {
                var rpid = (uint)r[0].ToLong();
                var def = eng.cfg.Rps.FirstOrDefault(x => x.Id == rpid);
                var vids = def == null ? new List<uint>() : def.Vids;
                return new DshRpContent { rpid = rpid, count = r[1].Count, v_list = r[1].Items.Select((v, i) => value_of(vids[i], v)).ToArray() };
            }).ToArray();
            count = rp_list.Length;
        }

        DshV_Value value_of(uint vid, SecsItem item)
        {
            var eng = DshEngine.current;
            var v = new DshV_Value { vid = vid, format = item.Format, size = item.Count, count = item.Format == SecsItem.L ? item.Count : 0 };
            if (item.Format == SecsItem.L)
            {
                var def = eng.get_var(vid);
                v.v_L_list.list = item.Items.Select((x, i) => value_of(def != null && i < def.Members.Length ? def.Members[i] : 0, x)).ToArray();
                return v;
            }
            v.value = Marshal.AllocHGlobal(item.Data.Length + 1);
            memory.Add(v.value);
            Marshal.Copy(item.Data, 0, v.value, item.Data.Length);
            Marshal.WriteByte(v.value, item.Data.Length, 0);
            return v;
        }
    }

    public partial class DshReport : IDisposable
    {
        RpDef def;
        public DshReport() { }
        public DshReport(uint rpid) { def = DshEngine.current == null ? null : DshEngine.current.cfg.Rps.FirstOrDefault(r => r.Id == rpid); }
        public void Dispose() { DshDebug.on_dispose(GetType()); }
        public string name { get { return def == null ? "" : def.Name; } }
    }

    public partial class DshAlarm : IDisposable
    {
        public const int ALCD_SET = 1;
        AlDef def;

        public DshAlarm() { }
        public DshAlarm(uint alid) { set_alid(alid); }
        public void Dispose() { DshDebug.on_dispose(GetType()); }

        public string name { get { return def == null ? "" : def.Name; } }

        public int get_id_list(uint[] ids, string[] names, int max)
        {
            int n = 0;
            if (DshEngine.current != null)
                foreach (var a in DshEngine.current.cfg.Als)
                {
                    if (n >= max || n >= ids.Length || n >= names.Length) break;
                    ids[n] = a.Id; names[n] = a.Name; n++;
                }
            return n;
        }
    }

    public partial class DshS6F11Send : IDisposable
    {
        readonly uint ceid;
        public DshS6F11Send(uint ceid) { this.ceid = ceid; }
        public void Dispose() { DshDebug.on_dispose(GetType()); }

        /// <summary>Checks the event, then sends it on an engine thread and calls cb with the end status
        /// (0, the host's ACKC6, or a negative error). Returns 0 or a negative error at once.</summary>
        public int send(DshCallback.callback_s6f11 cb, uint upara)
        {
            int ei = check(ceid);
            if (ei < 0) return ei;
            new Thread(() => cb(send_wait(ceid), ceid, upara)) { IsBackground = true, Name = "S6F11" }.Start();
            return 0;
        }

        /// <summary>Sends the event and waits for S6F12: 0, the host's ACKC6, or a negative error.</summary>
        public int send_wait(uint ceid)
        {
            int ei = check(ceid);
            if (ei < 0) return ei;
            var eng = DshEngine.current;
            HsmsMessage r;
            ei = eng.send_primary(6, 11, eng.event_report(ceid), out r);
            return ei < 0 ? ei : ack_of(r);
        }

        static int check(uint ceid)
        {
            var eng = DshEngine.current;
            var ce = eng == null ? null : eng.cfg.Ces.FirstOrDefault(c => c.Id == ceid);
            if (ce == null) return DshEngine.E_PARAM;
            return ce.Enabled ? eng.sendable() : DshEngine.E_DISABLED;
        }

        internal static int ack_of(HsmsMessage r)
        {
            try { return (int)r.Item.ToLong(); } catch (Exception) { return DshEngine.E_PARAM; }
        }
    }

    public partial class DshS5F1Send : IDisposable
    {
        readonly uint alid;
        public DshS5F1Send(uint alid) { this.alid = alid; }
        public void Dispose() { DshDebug.on_dispose(GetType()); }

        /// <summary>alcd 1 sets the alarm, 0 clears it; the end status reaches cb on an engine thread.</summary>
        public int send(int alcd, DshCallback.callback_s5f1 cb, uint upara)
        {
            int ei = check(alid);
            if (ei < 0) return ei;
            new Thread(() => cb(send_wait(alid, alcd), alid, upara)) { IsBackground = true, Name = "S5F1" }.Start();
            return 0;
        }

        /// <summary>Sends S5F1 (ALCD, ALID, ALTX) and waits for S5F2: 0, the host's ACKC5, or a negative error.</summary>
        public int send_wait(uint alid, int alcd)
        {
            int ei = check(alid);
            if (ei < 0) return ei;
            var eng = DshEngine.current;
            var al = eng.cfg.Als.First(a => a.Id == alid);
            al.On = alcd == DshAlarm.ALCD_SET;
            var body = SecsItem.List(SecsItem.Binary((byte)(al.On ? al.Alcd | 0x80 : al.Alcd & 0x7F)),
                                     eng.id_item(DshEngine.FMT_INDEX.ALID, alid), SecsItem.Ascii(al.Altx));
            HsmsMessage r;
            ei = eng.send_primary(5, 1, body, out r);
            return ei < 0 ? ei : DshS6F11Send.ack_of(r);
        }

        static int check(uint alid)
        {
            var eng = DshEngine.current;
            var al = eng == null ? null : eng.cfg.Als.FirstOrDefault(a => a.Id == alid);
            if (al == null) return DshEngine.E_PARAM;
            return al.Enabled ? eng.sendable() : DshEngine.E_DISABLED;
        }
    }
}
