// Stand-in for the vendor's GEM engine (part: objects kept by id: carriers, substrates, process and control jobs, recipes, process programs).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Runtime.InteropServices;

namespace DshEngClass
{
    internal static class Store
    {
        public static SecsItem A(string s) { return SecsItem.Ascii(s ?? ""); }
        public static SecsItem I4(long v) { return SecsItem.Number(SecsItem.I4, v); }

        /// <summary>Loads a stored record: 0, E_NOT_FOUND, or -1 when the record cannot be read.</summary>
        public static int Load(string kind, string id, Action<SecsItem> load)
        {
            var it = DshEngine.obj_get(kind, id);
            return it == null ? DshEngine.E_NOT_FOUND : Dec.Run(it, load);
        }

        public static string Trim(string id) { return (id ?? "").Trim(); }
    }

    // ---------------- carriers ----------------

    /// <summary>One slot of a carrier.</summary>
    public partial class DshCarSlot
    {
        public int id;
        public string substid = "";
        public string mid = "";
        public string location = "";
        public int state;

        public DshCarSlot(int slotid, string substid, string mid, string location)
        {
            id = slotid; this.substid = substid ?? ""; this.mid = mid ?? ""; this.location = location ?? "";
        }

        internal SecsItem Item() { return SecsItem.List(Store.I4(id), Store.A(substid), Store.A(mid), Store.A(location), Store.I4(state)); }

        internal static DshCarSlot Of(SecsItem s)
        {
            Dec.L(s, 5);
            return new DshCarSlot(Dec.Int(s[0]), Dec.Str(s[1]), Dec.Str(s[2]), Dec.Str(s[3])) { state = Dec.Int(s[4]) };
        }
    }

    /// <summary>A carrier (E87), kept by carrier id.</summary>
    public partial class DshCar : IDisposable
    {
        internal const string KIND = "CAR";
        public string carid = "";
        public int capacity;
        public string usage = "";
        public string location = "";
        public int map_status;
        public int acc_status;
        public int id_status;
        public int slot_count;
        public DshCarSlot[] slot_list = new DshCarSlot[0];

        public DshCar() { DshDebug.on_new(typeof(DshCar)); }

        /// <summary>The carrier carid, with its stored data when it is on file.</summary>
        public DshCar(string carid) : this() { this.carid = Store.Trim(carid); if (this.carid != "") get(this.carid); }

        public void Dispose() { DshDebug.on_dispose(typeof(DshCar)); }

        public string id { get { return carid; } set { carid = Store.Trim(value); } }

        internal SecsItem Item()
        {
            return SecsItem.List(Store.A(carid), Store.I4(capacity), Store.A(usage), Store.A(location), Store.I4(map_status),
                Store.I4(acc_status), Store.I4(id_status), SecsItem.List(slot_list.Take(slot_count).Select(s => s.Item())));
        }

        void load(SecsItem b)
        {
            Dec.L(b, 8);
            carid = Dec.Str(b[0]); capacity = Dec.Int(b[1]); usage = Dec.Str(b[2]); location = Dec.Str(b[3]);
            map_status = Dec.Int(b[4]); acc_status = Dec.Int(b[5]); id_status = Dec.Int(b[6]);
            slot_list = Dec.L(b[7]).Items.Select(DshCarSlot.Of).ToArray();
            slot_count = slot_list.Length;
        }

        public int get_id_list(string[] ids, string[] names, int max) { return DshEngine.obj_list(KIND, ids, names, max); }

        /// <summary>Puts an empty carrier id on file: 0, or negative when it is already there.</summary>
        public int alloc_id(string carid)
        {
            carid = Store.Trim(carid);
            return DshEngine.obj_put(KIND, carid, carid, new DshCar { carid = carid }.Item(), true);
        }

        public int get(string carid) { return Store.Load(KIND, Store.Trim(carid), load); }
        public int get() { return get(carid); }
        public int set() { return DshEngine.obj_put(KIND, carid, carid, Item()); }
        public int delete(string carid) { return DshEngine.obj_delete(KIND, Store.Trim(carid)); }

        /// <summary>Starts a carrier description: capacity max_slot, no slots yet (add appends them).</summary>
        public void init_set(string carid, int max_slot, string usage, int map_status, int id_status, int acc_status, string location)
        {
            this.carid = Store.Trim(carid); capacity = max_slot; this.usage = usage ?? ""; this.map_status = map_status;
            this.id_status = id_status; this.acc_status = acc_status; this.location = location ?? "";
            slot_list = new DshCarSlot[0]; slot_count = 0;
        }

        /// <summary>Appends a slot: 0, or -1 when the carrier already holds capacity slots.</summary>
        public int add(DshCarSlot slot)
        {
            if (slot == null || (capacity > 0 && slot_count >= capacity)) return DshEngine.E_PARAM;
            slot_list = slot_list.Take(slot_count).Concat(new[] { slot }).ToArray();
            slot_count = slot_list.Length;
            return 0;
        }

        /// <summary>Writes one status of the stored carrier whose id was set: 0, or E_NOT_FOUND.</summary>
        public int set_id_status(int status) { return update(c => c.id_status = status); }
        public int set_map_status(int status) { return update(c => c.map_status = status); }
        public int set_acc_status(int status) { return update(c => c.acc_status = status); }

        int update(Action<DshCar> change)
        {
            var c = new DshCar { carid = carid };
            int ei = c.get(carid);
            if (ei < 0) return ei;
            change(c);
            change(this);
            return c.set();
        }
    }

    /// <summary>A carrier and slot list (control job material specs, process job carriers).</summary>
    public partial class DshCarSlotMap
    {
        public string carid = "";
        public int slot_count;
        public int[] slotid_list = new int[0];

        internal static DshCarSlotMap Of(SecsItem s)
        {
            Dec.L(s, 2);
            var l = Dec.Ints(s[1]);
            return new DshCarSlotMap { carid = Dec.Str(s[0]), slotid_list = l, slot_count = l.Length };
        }

        internal SecsItem Item() { return SecsItem.List(Store.A(carid), SecsItem.List(slotid_list.Take(slot_count).Select(x => SecsItem.Number(SecsItem.U1, x)))); }
    }

    /// <summary>The carriers of a process job and their slots: list += car adds the carrier's slot ids.</summary>
    public partial class DshPrjCarList
    {
        public int count;
        public DshCarSlotMap[] list = new DshCarSlotMap[0];

        public static DshPrjCarList operator +(DshPrjCarList l, DshCar car)
        {
            l = l ?? new DshPrjCarList();
            if (car == null) return l;
            var m = new DshCarSlotMap { carid = car.carid, slotid_list = car.slot_list.Take(car.slot_count).Select(s => s.id).ToArray() };
            m.slot_count = m.slotid_list.Length;
            l.list = l.list.Take(l.count).Where(x => x.carid != car.carid).Concat(new[] { m }).ToArray();
            l.count = l.list.Length;
            return l;
        }
    }

    // ---------------- substrates ----------------

    /// <summary>A location history entry of a substrate.</summary>
    public partial class DshLocHist
    {
        public string location = "";
        public string time_in = "";
        public string time_out = "";

        public DshLocHist() { }
        public DshLocHist(string location, string time_in, string time_out) { this.location = location ?? ""; this.time_in = time_in ?? ""; this.time_out = time_out ?? ""; }

        /// <summary>The current time as E90 time text (yyyyMMddHHmmsscc).</summary>
        public string GetTime() { return DateTime.Now.ToString("yyyyMMddHHmmssff", CultureInfo.InvariantCulture); }
    }

    /// <summary>A substrate (E90), kept by substrate id.</summary>
    public partial class DshSubst : IDisposable
    {
        internal const string KIND = "SUBST";
        string substid = "";
        public string acquired_id = "";
        public string lot_id = "";
        public string location = "";
        public string source = "";
        public string destination = "";
        public string batch_location = "";
        public string pos_in_batch = "";
        public int state;
        public int id_status;
        public int material_status;
        public int proc_state;
        public int loc_state;
        public int type;
        public int usage;
        public int hist_count;
        public DshLocHist[] hist_list = new DshLocHist[0];

        public DshSubst() { DshDebug.on_new(typeof(DshSubst)); }

        /// <summary>The substrate substid, with its stored data when it is on file.</summary>
        public DshSubst(string substid) : this() { this.substid = Store.Trim(substid); if (this.substid != "") get(this.substid); }

        public void Dispose() { DshDebug.on_dispose(typeof(DshSubst)); }

        /// <summary>The substrate id (E90 ObjID).</summary>
        public string name { get { return substid; } }

        internal SecsItem Item()
        {
            var s = new[] { substid, acquired_id, lot_id, location, source, destination, batch_location, pos_in_batch }.Select(Store.A);
            var n = new[] { state, id_status, material_status, proc_state, loc_state, type, usage }.Select(x => Store.I4(x));
            var h = hist_list.Take(Math.Min(hist_count, hist_list.Length)).Where(x => x != null)
                             .Select(x => SecsItem.List(Store.A(x.location), Store.A(x.time_in), Store.A(x.time_out)));
            return SecsItem.List(SecsItem.List(s), SecsItem.List(n), SecsItem.List(h));
        }

        void load(SecsItem b)
        {
            Dec.L(b, 3);
            var s = Dec.Strs(Dec.L(b[0], 8));
            var n = Dec.Ints(Dec.L(b[1], 7));
            var h = Dec.L(b[2]).Items.Select(x => { Dec.L(x, 3); return new DshLocHist(Dec.Str(x[0]), Dec.Str(x[1]), Dec.Str(x[2])); }).ToArray();
            substid = s[0]; acquired_id = s[1]; lot_id = s[2]; location = s[3]; source = s[4]; destination = s[5]; batch_location = s[6]; pos_in_batch = s[7];
            state = n[0]; id_status = n[1]; material_status = n[2]; proc_state = n[3]; loc_state = n[4]; type = n[5]; usage = n[6];
            hist_list = h; hist_count = h.Length;
        }

        public int get_id_list(string[] ids, string[] names, int max) { return DshEngine.obj_list(KIND, ids, names, max); }

        public int alloc_id(string substid)
        {
            substid = Store.Trim(substid);
            return DshEngine.obj_put(KIND, substid, substid, new DshSubst { substid = substid }.Item(), true);
        }

        public int get(string substid) { return Store.Load(KIND, Store.Trim(substid), load); }
        public int set() { return DshEngine.obj_put(KIND, substid, substid, Item()); }
        public int delete(string substid) { return DshEngine.obj_delete(KIND, Store.Trim(substid)); }
    }

    // ---------------- process jobs ----------------

    /// <summary>A process job (E40), kept by job id. carid, mid, ceid and car_class take += to append.</summary>
    public partial class DshPrj : IDisposable
    {
        internal const string KIND = "PRJ";
        public string prjid = "";
        public int state;
        public int mf;
        public int prrecipemethod = 1;
        public string rcpid = "";
        public bool prprocessstart;
        /// <summary>Carrier ids (carid += id).</summary>
        public DshStrList carid = new DshStrList();
        /// <summary>Material ids (mid += id).</summary>
        public DshStrList mid = new DshStrList();
        /// <summary>Pause events (ceid += ceid).</summary>
        public DshPauseEvent ceid = new DshPauseEvent();
        /// <summary>Carriers with their slots (car_class += car).</summary>
        public DshPrjCarList car_class = new DshPrjCarList();
        int prjpri;
        List<SecsItem> rcp_params = new List<SecsItem>();

        public DshPrj() { DshDebug.on_new(typeof(DshPrj)); }
        public DshPrj(string prjid, int mf) : this() { this.prjid = Store.Trim(prjid); this.mf = mf; }
        internal DshPrj(bool quiet) { }

        public void Dispose() { DshDebug.on_dispose(typeof(DshPrj)); }

        public int carid_count { get { return carid == null ? 0 : carid.count; } }
        public string[] carid_list { get { return carid == null ? new string[0] : carid.list; } }
        public int mid_count { get { return mid == null ? 0 : mid.count; } }
        public string[] mid_list { get { return mid == null ? new string[0] : mid.list; } }
        public int ceid_count { get { return ceid == null ? 0 : ceid.count; } }
        public uint[] pause_ceid_list { get { return ceid == null ? new uint[0] : ceid.ceid_list; } }

        /// <summary>The job's recipe: setting takes the recipe's id; reading loads the stored recipe of rcpid.</summary>
        public DshRecipe recipe_class
        {
            get { return new DshRecipe(rcpid); }
            set { rcpid = value == null ? "" : value.rcpid; }
        }

        public void init_set(string prjid, int mf, int prjpri, string rcpid, int start)
        {
            this.prjid = Store.Trim(prjid); this.mf = mf; this.prjpri = prjpri; this.rcpid = rcpid ?? ""; prprocessstart = start != 0;
            prrecipemethod = 1; rcp_params = new List<SecsItem>();
            carid = new DshStrList(); mid = new DshStrList(); ceid = new DshPauseEvent(); car_class = new DshPrjCarList();
        }

        /// <summary>L,6 PRJOBID MF mtrl-list (L,3 PRRECIPEMETHOD RCPSPEC L,m params) PRPROCESSSTART L,p PRPAUSEEVENT.</summary>
        internal SecsItem job_item()
        {
            var mtrl = carid_list.Take(carid_count).Select(c =>
            {
                var m = car_class == null ? null : car_class.list.Take(car_class.count).FirstOrDefault(x => x.carid == c);
                return (m ?? new DshCarSlotMap { carid = c }).Item();
            }).Concat(mid_list.Take(mid_count).Select(Store.A));
            var eng = DshEngine.current;
            var ces = pause_ceid_list.Take(ceid_count).Select(c => eng == null ? SecsItem.Number(SecsItem.U4, c) : eng.id_item(DshEngine.FMT_INDEX.CEID, c));
            return SecsItem.List(Store.A(prjid), SecsItem.Number(SecsItem.U1, mf), SecsItem.List(mtrl),
                SecsItem.List(SecsItem.Number(SecsItem.U1, prrecipemethod), Store.A(rcpid), SecsItem.List(rcp_params)),
                Rsp.Bool(prprocessstart), SecsItem.List(ces));
        }

        internal void parse_job(SecsItem j)
        {
            Dec.L(j, 6);
            prjid = Dec.Str(j[0]);
            mf = Dec.Int(j[1]);
            carid = new DshStrList(); mid = new DshStrList(); car_class = new DshPrjCarList();
            foreach (var m in Dec.L(j[2]).Items)
            {
                if (m.Format == SecsItem.L)
                {
                    var cs = DshCarSlotMap.Of(m);
                    carid += cs.carid;
                    car_class.list = car_class.list.Concat(new[] { cs }).ToArray();
                    car_class.count = car_class.list.Length;
                }
                else mid += Dec.Str(m);
            }
            Dec.L(j[3], 3);
            prrecipemethod = Dec.Int(j[3][0]);
            rcpid = Dec.Str(j[3][1]);
            rcp_params = Dec.L(j[3][2]).Items.ToList();
            prprocessstart = Dec.Num(j[4]) != 0;
            var c = Dec.L(j[5]).Items.Select(Dec.UInt).ToArray();
            ceid = new DshPauseEvent { ceid_list = c, count = c.Length };
        }

        /// <summary>S16F11: L,7 DATAID PRJOBID MF mtrl recipe PRPROCESSSTART pause-events.</summary>
        public int decode(ref DSHMSG msg)
        {
            return Dec.Run(ref msg, b => { Dec.L(b, 7); parse_job(SecsItem.List(b.Items.Skip(1))); state = 0; });
        }

        internal SecsItem Item() { return SecsItem.List(job_item(), Store.I4(state), Store.I4(prjpri)); }

        void load(SecsItem b)
        {
            Dec.L(b, 3);
            parse_job(b[0]);
            state = Dec.Int(b[1]);
            prjpri = Dec.Int(b[2]);
        }

        public int get_id_list(string[] ids, string[] names, int max) { return DshEngine.obj_list(KIND, ids, names, max); }

        public int alloc_id(string prjid)
        {
            prjid = Store.Trim(prjid);
            return DshEngine.obj_put(KIND, prjid, prjid, new DshPrj(true) { prjid = prjid, mf = (int)DshLib.PRJ_MF_TYPES.PMF_CARRIER }.Item(), true);
        }

        public int get(string prjid) { return Store.Load(KIND, Store.Trim(prjid), load); }

        /// <summary>Stores the job: 0, or -1 without a job id or beyond the PRJ_MAX limits.</summary>
        public int set()
        {
            if (carid_count > (int)DshLib.PRJ_MAX.PRJ_MAX_CARID || mid_count > (int)DshLib.PRJ_MAX.PRJ_MAX_MID) return DshEngine.E_PARAM;
            return DshEngine.obj_put(KIND, prjid, prjid, Item());
        }

        public int delete(string prjid) { return DshEngine.obj_delete(KIND, Store.Trim(prjid)); }
    }

    /// <summary>Process jobs and their states (control job PRJobStatusList).</summary>
    public partial class DshPrjStateList
    {
        public int count;
        public string[] prj_list = new string[0];
        public int[] state_list = new int[0];
    }

    // ---------------- control jobs ----------------

    public partial class DshTextList
    {
        public int count;
        public string[] text_list = new string[0];
    }

    public partial class DshMaterialOutStatus
    {
        public int status;
        public DshCarSlotMap car_slot = new DshCarSlotMap();
    }

    public partial class DshMaterialOutSpec
    {
        public DshCarSlotMap src_car_slot = new DshCarSlotMap();
        public DshCarSlotMap dst_car_slot = new DshCarSlotMap();
    }

    /// <summary>Pause events; list += ceid appends one.</summary>
    public partial class DshPauseEvent
    {
        public int count;
        public uint[] ceid_list = new uint[0];

        public static DshPauseEvent operator +(DshPauseEvent l, uint ceid)
        {
            l = l ?? new DshPauseEvent();
            l.ceid_list = l.ceid_list.Take(l.count).Concat(new[] { ceid }).ToArray();
            l.count = l.ceid_list.Length;
            return l;
        }
    }

    public partial class DshCtrlRuleList
    {
        public int count;
        public DshObjPara[] control_list = new DshObjPara[0];
    }

    public partial class DshOutRuleList
    {
        public int count;
        public DshStatusPara[] output_list = new DshStatusPara[0];
    }

    /// <summary>One process job of a control job's ProcessingCtrlSpec: L,3 PRJOBID L,m (L,2 name value) L,k (L,2 status value).</summary>
    public partial class DshProcControlSpec
    {
        public string prjobid = "";
        public DshCtrlRuleList control_rule_list = new DshCtrlRuleList();
        public DshOutRuleList output_rule_list = new DshOutRuleList();
    }

    /// <summary>One control job attribute. attr_index: 0 ObjID, 1 CarrierInputSpec, 2 CurrentPRJob, 3 DataCollectionPlan,
    /// 4 MtrlOutByStatus, 5 MtrlOutSpec, 6 PauseEvent, 7 ProcessingCtrlSpec, 8 ProcessOrderMgmt, 9 PRJobStatusList,
    /// 10 StartMethod; -1 another attribute (str_data holds its text).</summary>
    public partial class DshCjAttr
    {
        internal static readonly string[] names = { "ObjID", "CarrierInputSpec", "CurrentPRJob", "DataCollectionPlan", "MtrlOutByStatus",
            "MtrlOutSpec", "PauseEvent", "ProcessingCtrlSpec", "ProcessOrderMgmt", "PRJobStatusList", "StartMethod" };

        public string attrid = "";
        public int attr_index = -1;
        public string str_data = "";
        public long num_data;
        public DshTextList text_list = new DshTextList();
        public int status_count;
        public DshMaterialOutStatus[] mtrl_out_status = new DshMaterialOutStatus[0];
        public int spec_count;
        public DshMaterialOutSpec[] mtrl_out_spec = new DshMaterialOutSpec[0];
        public DshPauseEvent pause_event = new DshPauseEvent();
        public int proc_count;
        public DshProcControlSpec[] proc_control_spec = new DshProcControlSpec[0];
        public DshPrjStateList prj_state_list = new DshPrjStateList();
        internal SecsItem pair;

        /// <summary>From L,2 ATTRID ATTRDATA.</summary>
        internal static DshCjAttr Of(SecsItem p)
        {
            Dec.L(p, 2);
            var a = new DshCjAttr { pair = p, attrid = Dec.Str(p[0]) };
            var d = p[1];
            a.attr_index = Array.FindIndex(names, n => string.Equals(n, a.attrid, StringComparison.OrdinalIgnoreCase));
            switch (a.attr_index)
            {
                case 1: case 2:
                    var t = Dec.Strs(d);
                    a.text_list = new DshTextList { text_list = t, count = t.Length };
                    break;
                case 4:
                    a.mtrl_out_status = Dec.L(d).Items.Select(x => { Dec.L(x, 2); return new DshMaterialOutStatus { status = Dec.Int(x[0]), car_slot = DshCarSlotMap.Of(x[1]) }; }).ToArray();
                    a.status_count = a.mtrl_out_status.Length;
                    break;
                case 5:
                    a.mtrl_out_spec = Dec.L(d).Items.Select(x => { Dec.L(x, 2); return new DshMaterialOutSpec { src_car_slot = DshCarSlotMap.Of(x[0]), dst_car_slot = DshCarSlotMap.Of(x[1]) }; }).ToArray();
                    a.spec_count = a.mtrl_out_spec.Length;
                    break;
                case 6:
                    var c = Dec.L(d).Items.Select(Dec.UInt).ToArray();
                    a.pause_event = new DshPauseEvent { ceid_list = c, count = c.Length };
                    break;
                case 7:
                    a.proc_control_spec = Dec.L(d).Items.Select(x =>
                    {
                        Dec.L(x, 3);
                        var cr = Dec.L(x[1]).Items.Select(DshObjPara.Of).ToArray();
                        var orl = Dec.L(x[2]).Items.Select(o => { Dec.L(o, 2); return new DshStatusPara(Dec.Int(o[0]), o[1]); }).ToArray();
                        return new DshProcControlSpec { prjobid = Dec.Str(x[0]), control_rule_list = new DshCtrlRuleList { control_list = cr, count = cr.Length },
                                                        output_rule_list = new DshOutRuleList { output_list = orl, count = orl.Length } };
                    }).ToArray();
                    a.proc_count = a.proc_control_spec.Length;
                    break;
                case 8: case 10:
                    a.num_data = Dec.Num(d);
                    break;
                case 9:
                    var ps = Dec.L(d).Items.Select(x => { Dec.L(x, 2); return new { id = Dec.Str(x[0]), st = Dec.Int(x[1]) }; }).ToList();
                    a.prj_state_list = new DshPrjStateList { prj_list = ps.Select(x => x.id).ToArray(), state_list = ps.Select(x => x.st).ToArray(), count = ps.Count };
                    break;
                default:
                    a.str_data = d.Format == SecsItem.L ? SmlText.Of(d) : Dec.Str(d);
                    break;
            }
            return a;
        }
    }

    /// <summary>A control job (E94) created by S14F9, kept by control job id.</summary>
    public partial class DshCj : IDisposable
    {
        internal const string KIND = "CJ";
        public string cjid = "";
        public int state;
        public string objspec = "";
        public string objtype = "";
        public int attr_count;
        public DshCjAttr[] attr_list = new DshCjAttr[0];

        public DshCj() { DshDebug.on_new(typeof(DshCj)); }

        /// <summary>The control job cjid, with its stored data when it is on file.</summary>
        public DshCj(string cjid) : this() { this.cjid = Store.Trim(cjid); if (this.cjid != "") Store.Load(KIND, this.cjid, load); }

        public void Dispose() { DshDebug.on_dispose(typeof(DshCj)); }

        public string id { get { return cjid; } set { cjid = Store.Trim(value); } }

        internal List<SecsItem> attr_items() { return attr_list.Take(attr_count).Select(a => a.pair).ToList(); }

        /// <summary>S14F9 L,3 OBJSPEC OBJTYPE L,a (L,2 ATTRID ATTRDATA), or S14F11 L,2 OBJSPEC L,a (...). The job id is
        /// the ObjID attribute, else the last part of OBJSPEC (after ':').</summary>
        public int decode(ref DSHMSG msg)
        {
            return Dec.Run(ref msg, b =>
            {
                Dec.L(b);
                if (b.Count != 2 && b.Count != 3) throw new FormatException("S14F9/S14F11 expected");
                objspec = Dec.Str(b[0]);
                objtype = b.Count == 3 ? Dec.Str(b[1]) : "";
                attr_list = Dec.L(b[b.Count - 1]).Items.Select(DshCjAttr.Of).ToArray();
                attr_count = attr_list.Length;
                var oid = attr_list.FirstOrDefault(a => a.attr_index == 0);
                cjid = oid != null ? oid.str_data : objspec.Substring(objspec.LastIndexOf(':') + 1);
                state = 0;
            });
        }

        internal SecsItem Item() { return SecsItem.List(Store.A(cjid), Store.I4(state), Store.A(objspec), Store.A(objtype), SecsItem.List(attr_items())); }

        void load(SecsItem b)
        {
            Dec.L(b, 5);
            cjid = Dec.Str(b[0]); state = Dec.Int(b[1]); objspec = Dec.Str(b[2]); objtype = Dec.Str(b[3]);
            attr_list = Dec.L(b[4]).Items.Select(DshCjAttr.Of).ToArray();
            attr_count = attr_list.Length;
        }

        public int set() { return DshEngine.obj_put(KIND, cjid, cjid, Item()); }
        public int delete(string cjid) { return DshEngine.obj_delete(KIND, Store.Trim(cjid)); }
    }

    // ---------------- recipes ----------------

    /// <summary>A recipe (E42), kept by recipe id; S15F13 creates or updates one.</summary>
    public partial class DshRecipe : IDisposable
    {
        internal const string KIND = "RCP";
        /// <summary>The recipe decoded last on this thread (for its S15F14 reply).</summary>
        [ThreadStatic] internal static DshRecipe last_decoded;

        public string rcpid = "";
        public string name = "";
        public string rcpbody = "";
        public int state;
        public int attr_count;
        public DshObjPara[] attr_list = new DshObjPara[0];

        public DshRecipe() { DshDebug.on_new(typeof(DshRecipe)); }

        /// <summary>The recipe rcpid, with its stored data when it is on file.</summary>
        public DshRecipe(string rcpid) : this() { this.rcpid = name = Store.Trim(rcpid); if (this.rcpid != "") get(this.rcpid); }

        public void Dispose() { DshDebug.on_dispose(typeof(DshRecipe)); }

        public string id { get { return rcpid; } set { string v = Store.Trim(value); if (name == "" || name == rcpid) name = v; rcpid = v; } }

        /// <summary>Removes every attribute.</summary>
        public void clear() { attr_list = new DshObjPara[0]; attr_count = 0; }

        /// <summary>Adds (or replaces) an attribute with a text value.</summary>
        public void add_attr(string name, string value)
        {
            var l = attr_list.Take(attr_count).Where(a => a.name != name).ToList();
            l.Add(new DshObjPara(name, SecsItem.Ascii(value)));
            attr_list = l.ToArray();
            attr_count = attr_list.Length;
        }

        /// <summary>S15F13: L,5 DATAID RCPUPDT RCPSPEC L,m (L,2 RCPATTRID RCPATTRDATA) RCPBODY.</summary>
        public int decode(ref DSHMSG msg)
        {
            int ei = Dec.Run(ref msg, b =>
            {
                Dec.L(b, 5);
                rcpid = name = Dec.Str(b[2]);
                attr_list = Dec.L(b[3]).Items.Select(DshObjPara.Of).ToArray();
                attr_count = attr_list.Length;
                rcpbody = Dec.Str(b[4]);
            });
            last_decoded = ei == 0 ? this : null;
            return ei;
        }

        /// <summary>The S15F13 body of this recipe.</summary>
        internal SecsItem message_item(int dataid, bool update)
        {
            return SecsItem.List(SecsItem.Number(SecsItem.U4, (uint)dataid), Rsp.Bool(update), Store.A(rcpid),
                SecsItem.List(attr_list.Take(attr_count).Select(a => a.Pair())), Store.A(rcpbody));
        }

        internal SecsItem Item()
        {
            return SecsItem.List(Store.A(rcpid), Store.A(name), Store.I4(state), SecsItem.List(attr_list.Take(attr_count).Select(a => a.Pair())), Store.A(rcpbody));
        }

        void load(SecsItem b)
        {
            Dec.L(b, 5);
            rcpid = Dec.Str(b[0]); name = Dec.Str(b[1]); state = Dec.Int(b[2]);
            attr_list = Dec.L(b[3]).Items.Select(DshObjPara.Of).ToArray();
            attr_count = attr_list.Length;
            rcpbody = Dec.Str(b[4]);
        }

        internal static SecsItem renamed(SecsItem stored, string new_id)
        {
            var r = new DshRecipe(true);
            r.load(stored);
            if (r.name == r.rcpid) r.name = new_id;
            r.rcpid = new_id;
            return r.Item();
        }

        DshRecipe(bool quiet) { }

        public int get_id_list(string[] ids, string[] names, int max) { return DshEngine.obj_list(KIND, ids, names, max); }

        public int alloc_id(string rcpid)
        {
            rcpid = Store.Trim(rcpid);
            return DshEngine.obj_put(KIND, rcpid, rcpid, new DshRecipe(true) { rcpid = rcpid, name = rcpid }.Item(), true);
        }

        public int get(string rcpid) { return Store.Load(KIND, Store.Trim(rcpid), load); }
        public int get() { return get(rcpid); }
        public int set() { return DshEngine.obj_put(KIND, rcpid, name == "" ? rcpid : name, Item()); }
        public int delete(string rcpid) { return DshEngine.obj_delete(KIND, Store.Trim(rcpid)); }
    }

    // ---------------- process programs ----------------

    public partial class DshPP
    {
        /// <summary>S7F5: the body is the PPID.</summary>
        public int decode_S7F5(ref DSHMSG msg) { return Dec.Run(ref msg, b => { ppid = Dec.Str(b); }); }

        /// <summary>Loads the stored process program ppid: 0, or E_NOT_FOUND (ppbody then empty).</summary>
        public int get(string ppid)
        {
            this.ppid = ppid ?? "";
            ppbody = "";
            var eng = DshEngine.current;
            if (eng == null) return DshEngine.E_PARAM;
            string body;
            lock (eng.sync) if (!eng.pp_store.TryGetValue(this.ppid, out body)) return DshEngine.E_NOT_FOUND;
            ppbody = body;
            return 0;
        }
    }

    /// <summary>A command code of a formatted process program and its parameters.</summary>
    public partial class DshCcode
    {
        public IntPtr ccode;
        public int ccode_format;
        public int ccode_size;
        public int para_count;
        public DshObjPara[] para_list = new DshObjPara[0];
        internal readonly SecsItem code;

        internal DshCcode(SecsItem code, IEnumerable<DshObjPara> paras)
        {
            this.code = code;
            ccode = Native.Copy(code);
            ccode_format = code.Format;
            ccode_size = code.Count;
            para_list = paras.ToArray();
            para_count = para_list.Length;
        }

        ~DshCcode() { Native.Free(ref ccode); }

        internal SecsItem Item() { return SecsItem.List(code, SecsItem.List(para_list.Take(para_count).Select(p => p.item))); }
    }

    /// <summary>A formatted process program (S7F23), kept by PPID.</summary>
    public partial class DshFPP : IDisposable
    {
        internal const string KIND = "FPP";
        public string fppid = "";
        public string name = "";
        public string mdln = "";
        public string softrev = "";
        public int state;
        public int ccode_count;
        public DshCcode[] ccode_list = new DshCcode[0];

        public DshFPP() { DshDebug.on_new(typeof(DshFPP)); }

        /// <summary>The program fppid, with its stored data when it is on file.</summary>
        public DshFPP(string fppid) : this() { this.fppid = name = Store.Trim(fppid); if (this.fppid != "") get(this.fppid); }

        public void Dispose() { DshDebug.on_dispose(typeof(DshFPP)); }

        public string id { get { return fppid; } set { string old = fppid; fppid = Store.Trim(value); if (name == "" || name == old) name = fppid; } }

        /// <summary>Removes every command code.</summary>
        public void clear() { ccode_list = new DshCcode[0]; ccode_count = 0; }

        /// <summary>Appends a command code (A) with no parameters yet.</summary>
        public int add_ccode(string ccode)
        {
            ccode_list = ccode_list.Take(ccode_count).Concat(new[] { new DshCcode(SecsItem.Ascii(ccode), new DshObjPara[0]) }).ToArray();
            ccode_count = ccode_list.Length;
            return 0;
        }

        /// <summary>Appends a parameter (one value of format; A: the text) to the last command code: 0, or -1.</summary>
        public int add_para(IntPtr data, int format)
        {
            if (ccode_count == 0 || data == IntPtr.Zero || format == SecsItem.L || !SecsItem.IsFormat(format)) return DshEngine.E_PARAM;
            var last = ccode_list[ccode_count - 1];
            var p = new DshObjPara("", SecsItem.Raw(format, Native.Read(data, format, 1)));
            ccode_list[ccode_count - 1] = new DshCcode(last.code, last.para_list.Take(last.para_count).Concat(new[] { p }));
            return 0;
        }

        /// <summary>L,4 PPID MDLN SOFTREV L,c (L,2 CCODE L,p PPARM): the S7F23 and S7F26 body.</summary>
        internal SecsItem message_item()
        {
            return SecsItem.List(Store.A(fppid), Store.A(mdln), Store.A(softrev), SecsItem.List(ccode_list.Take(ccode_count).Select(c => c.Item())));
        }

        internal void parse_message(SecsItem b)
        {
            Dec.L(b, 4);
            fppid = Dec.Str(b[0]); mdln = Dec.Str(b[1]); softrev = Dec.Str(b[2]);
            ccode_list = Dec.L(b[3]).Items.Select(c =>
            {
                Dec.L(c, 2);
                if (c[0].Format == SecsItem.L) throw new FormatException("bad CCODE");
                return new DshCcode(c[0], Dec.L(c[1]).Items.Select(x => new DshObjPara("", x)));
            }).ToArray();
            ccode_count = ccode_list.Length;
            if (name == "") name = fppid;
        }

        /// <summary>S7F23: L,4 PPID MDLN SOFTREV L,c (L,2 CCODE L,p PPARM).</summary>
        public int decode(ref DSHMSG msg) { return Dec.Run(ref msg, b => { name = ""; parse_message(b); }); }

        /// <summary>S7F25: the body is the PPID.</summary>
        public int decode_S7F25(ref DSHMSG msg) { return Dec.Run(ref msg, b => { fppid = Dec.Str(b); }); }

        internal SecsItem Item() { return SecsItem.List(message_item(), Store.A(name), Store.I4(state)); }

        void load(SecsItem b)
        {
            Dec.L(b, 3);
            name = Dec.Str(b[1]);
            parse_message(b[0]);
            state = Dec.Int(b[2]);
        }

        public int get_id_list(string[] ids, string[] names, int max) { return DshEngine.obj_list(KIND, ids, names, max); }

        public int alloc_id(string fppid)
        {
            fppid = Store.Trim(fppid);
            var f = SecsItem.List(SecsItem.List(Store.A(fppid), Store.A(""), Store.A(""), SecsItem.List()), Store.A(fppid), Store.I4(0));
            return DshEngine.obj_put(KIND, fppid, fppid, f, true);
        }

        public int get(string fppid) { return Store.Load(KIND, Store.Trim(fppid), load); }
        public int set() { return DshEngine.obj_put(KIND, fppid, name == "" ? fppid : name, Item()); }
        public int delete(string fppid) { return DshEngine.obj_delete(KIND, Store.Trim(fppid)); }
    }
}
