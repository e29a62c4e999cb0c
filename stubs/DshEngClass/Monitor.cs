// Stand-in for the vendor's GEM engine (part: limit monitoring, trace data collection, spooling setup).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Runtime.InteropServices;
using System.Threading;

namespace DshEngClass
{
    // ---------------- limits ----------------

    /// <summary>The limits of one variable (E30 limits monitoring), kept by VID: each limit id has an upper and a
    /// lower deadband of one value in the variable's format.</summary>
    public partial class DshLimit : IDisposable
    {
        internal const string KIND = "LIMIT";
        public uint vid;
        public string name = "";
        public int format;
        public int count;
        public int[] id_list = new int[0];
        /// <summary>Engine-owned copies of the deadbands, one value each.</summary>
        public IntPtr[] upper_db = new IntPtr[0];
        public IntPtr[] lower_db = new IntPtr[0];
        List<byte[]> up = new List<byte[]>(), low = new List<byte[]>();

        public DshLimit() { DshDebug.on_new(typeof(DshLimit)); }
        internal DshLimit(bool quiet) { }

        ~DshLimit() { free(); DshDebug.on_free(typeof(DshLimit)); }

        public void Dispose() { free(); DshDebug.on_dispose(typeof(DshLimit)); GC.SuppressFinalize(this); }

        void free()
        {
            for (int i = 0; i < upper_db.Length; i++) Native.Free(ref upper_db[i]);
            for (int i = 0; i < lower_db.Length; i++) Native.Free(ref lower_db[i]);
        }

        void publish()
        {
            free();
            count = id_list.Length;
            upper_db = up.Select(Native.Copy).ToArray();
            lower_db = low.Select(Native.Copy).ToArray();
        }

        /// <summary>Chooses the variable (its name and format) and starts with no limits.</summary>
        public void set_id(uint vid)
        {
            this.vid = vid;
            var v = DshEngine.current == null ? null : DshEngine.current.get_var(vid);
            name = v == null ? "" : v.Name;
            format = v == null ? -1 : v.Format;
            clear();
        }

        public void clear() { id_list = new int[0]; up.Clear(); low.Clear(); publish(); }

        /// <summary>Adds (or replaces) a limit; the deadbands are one value each in the variable's format, copied here.
        /// 0, or -1 when the variable is not numeric, a value is missing, or upper is below lower.</summary>
        public int add_limitid(int limitid, IntPtr upper, IntPtr lower)
        {
            if (!numeric(format) || upper == IntPtr.Zero || lower == IntPtr.Zero) return DshEngine.E_PARAM;
            byte[] u = Native.Read(upper, format, 1), l = Native.Read(lower, format, 1);
            if (SecsItem.ElementDouble(format, u, 0) < SecsItem.ElementDouble(format, l, 0)) return DshEngine.E_PARAM;
            int i = Array.IndexOf(id_list, limitid);
            if (i >= 0) { up[i] = u; low[i] = l; }
            else { id_list = id_list.Concat(new[] { limitid }).ToArray(); up.Add(u); low.Add(l); }
            publish();
            return 0;
        }

        /// <summary>A limit from deadband texts, converted to the variable's format; ignored when they do not fit it.</summary>
        internal void add_limit(int limitid, string upper, string lower)
        {
            if (!numeric(format)) return;
            IntPtr u = DshLib.StringToFormatData(upper, format), l = DshLib.StringToFormatData(lower, format);
            try { if (u != IntPtr.Zero && l != IntPtr.Zero) add_limitid(limitid, u, l); }
            finally { if (u != IntPtr.Zero) Marshal.FreeCoTaskMem(u); if (l != IntPtr.Zero) Marshal.FreeCoTaskMem(l); }
        }

        internal static bool numeric(int f) { return SecsItem.IsFormat(f) && f != SecsItem.L && f != SecsItem.A && f != SecsItem.BOOLEAN && f != SecsItem.B; }

        /// <summary>L,2 VID L,n (L,3 LIMITID UPPERDB LOWERDB).</summary>
        internal SecsItem Item()
        {
            return SecsItem.List(SecsItem.Number(SecsItem.U4, vid), SecsItem.List(id_list.Select((id, i) =>
                SecsItem.List(SecsItem.Number(SecsItem.U1, (byte)id), SecsItem.Raw(format, up[i]), SecsItem.Raw(format, low[i])))));
        }

        void load(SecsItem b)
        {
            Dec.L(b, 2);
            set_id(Dec.UInt(b[0]));
            foreach (var x in Dec.L(b[1]).Items)
            {
                Dec.L(x, 3);
                id_list = id_list.Concat(new[] { Dec.Int(x[0]) }).ToArray();
                up.Add(x[1].Data); low.Add(x[2].Data);
            }
            publish();
        }

        /// <summary>Loads the stored limits of vid: 0, or E_NOT_FOUND (then the variable with no limits).</summary>
        public int get(uint vid)
        {
            int ei = Store.Load(KIND, vid.ToString(CultureInfo.InvariantCulture), load);
            if (ei < 0) set_id(vid);
            return ei;
        }

        /// <summary>Stores the limits (none: removes the variable's limits): 0, or -1 for an unknown or non-numeric variable.</summary>
        public int set()
        {
            if (!numeric(format)) return DshEngine.E_PARAM;
            string key = vid.ToString(CultureInfo.InvariantCulture);
            if (count == 0) { DshEngine.obj_delete(KIND, key); if (DshEngine.current != null) DshEngine.current.forget_zones(vid); return 0; }
            int ei = DshEngine.obj_put(KIND, key, name, Item());
            if (ei == 0 && DshEngine.current != null) DshEngine.current.forget_zones(vid);
            return ei;
        }

        public int delete(uint vid) { return DshEngine.obj_delete(KIND, vid.ToString(CultureInfo.InvariantCulture)); }

        static DshCallback.DshLimitEventHandle handler;

        /// <summary>true while limit events are reported to a handler.</summary>
        public static bool event_monitor_state { get { return handler != null; } }

        /// <summary>From now on each limit transition of a variable's value calls h on an engine thread.</summary>
        public static void start_event_monitor(DshCallback.DshLimitEventHandle h) { handler = h; }
        public static void stop_event_monitor() { handler = null; }

        internal static DshCallback.DshLimitEventHandle Handler { get { return handler; } }
    }

    /// <summary>Limits of several variables: S2F45 L,2 DATAID L,m (L,2 VID L,n (L,3 LIMITID UPPERDB LOWERDB)).</summary>
    public partial class DshLimitList
    {
        public int count;
        public DshLimit[] list = new DshLimit[0];

        /// <summary>0, or -1 when the body is not of that layout. Deadbands are taken in each variable's own format
        /// (by value); an unknown or non-numeric variable gets no limits, so its set() fails.</summary>
        public int decode(ref DSHMSG msg)
        {
            return Dec.Run(ref msg, b =>
            {
                Dec.L(b, 2);
                list = Dec.L(b[1]).Items.Select(v =>
                {
                    Dec.L(v, 2);
                    var l = new DshLimit(true);
                    l.set_id(Dec.UInt(v[0]));
                    foreach (var x in Dec.L(v[1]).Items)
                    {
                        Dec.L(x, 3);
                        if (x[1].Format == SecsItem.L || x[2].Format == SecsItem.L) throw new FormatException("bad deadband");
                        l.add_limit(Dec.Int(x[0]), x[1].ValueText(), x[2].ValueText());
                    }
                    return l;
                }).ToArray();
                count = list.Length;
            });
        }
    }

    /// <summary>Acknowledge of one variable's limits (S2F46 data).</summary>
    public partial class DshLimitRsp
    {
        public uint vid;
        public int lvack;
        public int count;
        public int[] limit_id = new int[0];
        public int[] limitack = new int[0];
    }

    /// <summary>S2F46 data: VLAACK and, per variable, LVACK and each limit's LIMITACK.</summary>
    public partial class DshLimitRspList
    {
        public int vlaack;
        public int count;
        public DshLimitRsp[] list = new DshLimitRsp[0];

        public DshLimitRspList(int vlaack) { this.vlaack = vlaack; }

        /// <summary>L,2 VLAACK L,m (L,3 VID LVACK L,n (L,2 LIMITID LIMITACK)).</summary>
        internal SecsItem Item()
        {
            var eng = DshEngine.current;
            return SecsItem.List(Rsp.B(vlaack), SecsItem.List(list.Take(count).Select(r => SecsItem.List(
                eng == null ? SecsItem.Number(SecsItem.U4, r.vid) : eng.id_item(DshEngine.FMT_INDEX.VID, r.vid), Rsp.B(r.lvack),
                SecsItem.List(r.limit_id.Take(r.count).Select((id, j) => SecsItem.List(SecsItem.Number(SecsItem.U1, (byte)id), Rsp.B(r.limitack[j]))))))));
        }
    }

    public partial class DshS2F46Response
    {
        public int response(uint trid, ref DshLimitRspList ack) { return Rsp.Send(trid, 46, ack.Item()); }
    }

    public partial class DshEngine
    {
        /// <summary>Zone of each (vid, limit id): 1 above the upper deadband, -1 below the lower one, 0 not yet outside.</summary>
        readonly Dictionary<KeyValuePair<uint, int>, int> zones = new Dictionary<KeyValuePair<uint, int>, int>();

        internal void forget_zones(uint vid)
        {
            lock (zones) foreach (var k in zones.Keys.Where(k => k.Key == vid).ToList()) zones.Remove(k);
        }

        /// <summary>Compares the old and new value of a variable with its stored limits and reports each transition.</summary>
        internal void check_limits(VarDef v, byte[] old)
        {
            var h = DshLimit.Handler;
            if (h == null || !DshLimit.numeric(v.Format)) return;
            var lim = new DshLimit(true);
            if (lim.get(v.Id) != 0) { lim.Dispose(); return; }
            byte[] now;
            lock (sync) now = v.Data;
            int es = SecsItem.ElementSize(v.Format);
            if (now.Length < es) { lim.Dispose(); return; }
            double x = SecsItem.ElementDouble(v.Format, now, 0);
            for (int i = 0; i < lim.count; i++)
            {
                double u = SecsItem.ElementDouble(v.Format, Native.Read(lim.upper_db[i], v.Format, 1), 0);
                double l = SecsItem.ElementDouble(v.Format, Native.Read(lim.lower_db[i], v.Format, 1), 0);
                var key = new KeyValuePair<uint, int>(v.Id, lim.id_list[i]);
                int zone, was;
                lock (zones)
                {
                    if (!zones.TryGetValue(key, out was))
                    {
                        double o = old != null && old.Length >= es ? SecsItem.ElementDouble(v.Format, old, 0) : x;
                        was = o > u ? 1 : o < l ? -1 : 0;
                    }
                    zone = x > u ? 1 : x < l ? -1 : was;
                    zones[key] = zone;
                }
                if (zone == was || zone == 0) continue;
                string text = SecsItem.ValuesText(v.Format, now, 1);
                uint vid = v.Id;
                int direction = zone == 1 ? 0 : 1;
                new Thread(() =>
                {
                    IntPtr p = Marshal.StringToHGlobalAnsi(text);
                    try { h(vid, p, direction); } finally { Marshal.FreeHGlobal(p); }
                }) { IsBackground = true, Name = "limit" }.Start();
            }
            lim.Dispose();
        }
    }

    // ---------------- trace data collection ----------------

    /// <summary>A trace (S2F23: L,5 TRID DSPER TOTSMP REPGSZ L,n SVID), kept by trace id; enable() starts sampling.</summary>
    public partial class DshTrace : IDisposable
    {
        internal const string KIND = "TRACE";
        public string traceid = "";
        /// <summary>Sampling period hhmmss or hhmmsscc.</summary>
        public string dsper = "";
        public int total_sample;
        public int group_size;
        public int svid_count;
        public uint[] svid_list = new uint[0];

        public DshTrace() { DshDebug.on_new(typeof(DshTrace)); }
        internal DshTrace(string traceid) { this.traceid = traceid; }
        public void Dispose() { DshDebug.on_dispose(typeof(DshTrace)); }

        public int decode(ref DSHMSG msg)
        {
            return Dec.Run(ref msg, b =>
            {
                Dec.L(b, 5);
                traceid = Dec.Str(b[0]); dsper = Dec.Str(b[1]); total_sample = Dec.Int(b[2]); group_size = Dec.Int(b[3]);
                svid_list = Dec.L(b[4]).Items.Select(Dec.UInt).ToArray();
                svid_count = svid_list.Length;
            });
        }

        /// <summary>The period in milliseconds; -1 when dsper is not hhmmss or hhmmsscc.</summary>
        internal int period_ms()
        {
            if ((dsper.Length != 6 && dsper.Length != 8) || !dsper.All(char.IsDigit)) return -1;
            int ms = (int.Parse(dsper.Substring(0, 2)) * 3600 + int.Parse(dsper.Substring(2, 2)) * 60 + int.Parse(dsper.Substring(4, 2))) * 1000;
            if (dsper.Length == 8) ms += int.Parse(dsper.Substring(6, 2)) * 10;
            return ms;
        }

        /// <summary>Stores the trace (TOTSMP 0 ends and removes it): 0, or -1 for an unknown SV, a bad period or group size.</summary>
        public int set()
        {
            var eng = DshEngine.current;
            if (eng == null || traceid == "") return DshEngine.E_PARAM;
            eng.stop_trace(traceid);
            if (total_sample == 0) { DshEngine.obj_delete(KIND, traceid); return 0; }
            if (period_ms() <= 0 || group_size < 1 || total_sample < 0 || svid_list.Take(svid_count).Any(s => { var v = eng.get_var(s); return v == null || v.Kind != "SV"; }))
                return DshEngine.E_PARAM;
            return DshEngine.obj_put(KIND, traceid, traceid, Item());
        }

        internal SecsItem Item()
        {
            return SecsItem.List(Store.A(traceid), Store.A(dsper), SecsItem.Number(SecsItem.U4, (uint)total_sample),
                SecsItem.Number(SecsItem.U4, (uint)group_size), SecsItem.List(svid_list.Take(svid_count).Select(s => SecsItem.Number(SecsItem.U4, s))));
        }

        /// <summary>Starts sampling the stored trace traceid on an engine thread: every group_size samples go to the host as S6F1.</summary>
        public int enable()
        {
            var eng = DshEngine.current;
            if (eng == null || DshEngine.obj_get(KIND, traceid) == null) return DshEngine.E_NOT_FOUND;
            eng.start_trace(this);
            return 0;
        }
    }

    /// <summary>One trace report: samples of the trace's SVs, entry k = sample i * vid_count + variable j.</summary>
    public partial class DshTraceData
    {
        public string traceid = "";
        public int sample_no;
        public string sample_time = "";
        public int count;
        public int vid_count;
        public DshTrace trace_class;
        public DshObjPara[] list = new DshObjPara[0];

        internal DshTraceData(DshTrace t, int sample_no, string time, List<SecsItem> values)
        {
            trace_class = t; traceid = t.traceid; this.sample_no = sample_no; sample_time = time;
            vid_count = t.svid_count;
            list = values.Select(v => new DshObjPara("", v)).ToArray();
            count = list.Length;
        }

        /// <summary>S6F1: L,4 TRID SMPLN STIME L,n SV.</summary>
        internal SecsItem Item()
        {
            return SecsItem.List(Store.A(traceid), SecsItem.Number(SecsItem.U4, (uint)sample_no), Store.A(sample_time),
                SecsItem.List(list.Select(p => p.item)));
        }
    }

    public partial class DshEngine
    {
        readonly Dictionary<string, CancellationTokenSource> traces = new Dictionary<string, CancellationTokenSource>();

        internal void stop_trace(string id)
        {
            lock (traces)
            {
                CancellationTokenSource c;
                if (traces.TryGetValue(id, out c)) { c.Cancel(); traces.Remove(id); }
            }
        }

        internal void start_trace(DshTrace def)
        {
            var t = new DshTrace(def.traceid);
            DshTrace.load_into(t);
            var cts = new CancellationTokenSource();
            lock (traces) { stop_trace(t.traceid); traces[t.traceid] = cts; }
            new Thread(() => run_trace(t, cts.Token)) { IsBackground = true, Name = "trace " + t.traceid }.Start();
        }

        void run_trace(DshTrace t, CancellationToken stop)
        {
            int period = t.period_ms();
            var values = new List<SecsItem>();
            for (int n = 1; n <= t.total_sample; n++)
            {
                if (stop.WaitHandle.WaitOne(period)) return;
                values.AddRange(t.svid_list.Take(t.svid_count).Select(var_item));
                if (n % t.group_size == 0 || n == t.total_sample)
                {
                    var data = new DshTraceData(t, n, DateTime.Now.ToString("yyyyMMddHHmmssff", CultureInfo.InvariantCulture), values);
                    HsmsMessage r;
                    send_primary(6, 1, data.Item(), out r);
                    values = new List<SecsItem>();
                }
            }
            lock (traces) { CancellationTokenSource c; if (traces.TryGetValue(t.traceid, out c) && c.Token == stop) traces.Remove(t.traceid); }
            obj_delete(DshTrace.KIND, t.traceid);
        }
    }

    public partial class DshTrace
    {
        internal static void load_into(DshTrace t)
        {
            var b = DshEngine.obj_get(KIND, t.traceid);
            if (b == null) return;
            t.dsper = Dec.Str(b[1]); t.total_sample = Dec.Int(b[2]); t.group_size = Dec.Int(b[3]);
            t.svid_list = Dec.L(b[4]).Items.Select(Dec.UInt).ToArray();
            t.svid_count = t.svid_list.Length;
        }
    }

    // ---------------- spooling ----------------

    /// <summary>The spooled streams and functions, indexed by stream (0-127; null where a stream is not spooled).
    /// A stream with no functions listed spools all of its functions.</summary>
    public partial class DshSpool
    {
        internal const string KIND = "SPOOL";
        public DshSpoolRspUnit[] list = new DshSpoolRspUnit[128];

        public DshSpool()
        {
            foreach (var id in DshEngine.obj_ids(KIND))
            {
                int s;
                var it = DshEngine.obj_get(KIND, id);
                if (int.TryParse(id, out s) && s >= 0 && s < 128 && it != null) list[s] = new DshSpoolRspUnit { stream = s, func_list = Dec.Ints(it) };
            }
        }

        public void clear_stream(int stream) { if (stream >= 0 && stream < 128) list[stream] = null; }

        public void add_func(int stream, int function)
        {
            if (stream < 0 || stream >= 128) return;
            var u = list[stream] ?? (list[stream] = new DshSpoolRspUnit { stream = stream, func_list = new int[0] });
            if (!u.func_list.Contains(function)) u.func_list = u.func_list.Concat(new[] { function }).ToArray();
        }

        /// <summary>Makes this object's entry of the stream the engine's spooling setup: 0, or -1 for a bad stream.</summary>
        public int set(int stream)
        {
            if (stream < 1 || stream >= 128) return DshEngine.E_PARAM;
            string id = stream.ToString(CultureInfo.InvariantCulture);
            var u = list[stream];
            if (u == null) { DshEngine.obj_delete(KIND, id); return 0; }
            return DshEngine.obj_put(KIND, id, "S" + id, SecsItem.List(u.func_list.Select(f => SecsItem.Number(SecsItem.U1, (byte)f))));
        }
    }
}
