// Stand-in for the vendor's GEM engine (part: decoding host primaries into the fields the handlers read).
using System;
using System.Collections.Generic;
using System.Linq;

namespace DshEngClass
{
    /// <summary>Shape checks for decoders: each throws FormatException when the body differs from the layout.</summary>
    internal static class Dec
    {
        /// <summary>0 when parse accepted the body, -1 when it is missing or not of the expected layout.</summary>
        public static int Run(ref DSHMSG m, Action<SecsItem> parse)
        {
            var b = DshEngine.body_of(ref m);
            return b == null ? DshEngine.E_PARAM : Run(b, parse);
        }

        public static int Run(SecsItem b, Action<SecsItem> parse)
        {
            try { parse(b); return 0; }
            catch (Exception e) when (e is FormatException || e is ArgumentException || e is IndexOutOfRangeException || e is OverflowException)
            {
                return DshEngine.E_PARAM;
            }
        }

        public static SecsItem L(SecsItem it, int n = -1)
        {
            if (it == null || it.Format != SecsItem.L || (n >= 0 && it.Count != n)) throw new FormatException("list expected");
            return it;
        }

        /// <summary>An A item's text, or a single-valued item's value as text.</summary>
        public static string Str(SecsItem it)
        {
            if (it == null || it.Format == SecsItem.L) throw new FormatException("text expected");
            return it.Format == SecsItem.A ? it.Text : it.ValueText();
        }

        public static long Num(SecsItem it)
        {
            if (it == null || it.Format == SecsItem.L || it.Count < 1) throw new FormatException("number expected");
            return it.Format == SecsItem.BOOLEAN ? it.Data[0] : it.ToLong();
        }

        public static int Int(SecsItem it) { return checked((int)Num(it)); }
        public static uint UInt(SecsItem it) { return checked((uint)Num(it)); }
        public static string[] Strs(SecsItem it) { return L(it).Items.Select(Str).ToArray(); }
        public static int[] Ints(SecsItem it) { return L(it).Items.Select(Int).ToArray(); }
    }

    /// <summary>A named value: value is an engine-owned copy (A: NUL-terminated text, L: its member count).</summary>
    public partial class DshObjPara
    {
        public string name = "";
        public IntPtr value;
        public int format;
        public int size;
        internal readonly SecsItem item;

        internal DshObjPara(string name, SecsItem item)
        {
            this.name = name ?? "";
            this.item = item;
            format = item.Format;
            size = item.Count;
            value = Native.Copy(item);
        }

        /// <summary>From L[2] NAME VALUE.</summary>
        internal static DshObjPara Of(SecsItem pair) { Dec.L(pair, 2); return new DshObjPara(Dec.Str(pair[0]), pair[1]); }

        internal SecsItem Pair() { return SecsItem.List(SecsItem.Ascii(name), item); }

        ~DshObjPara() { Native.Free(ref value); }
    }

    /// <summary>The elements of a list value.</summary>
    public partial class DshObjParaList
    {
        public int count;
        public DshObjPara[] list = new DshObjPara[0];
        internal DshObjParaList(IEnumerable<DshObjPara> l) { list = l.ToArray(); count = list.Length; }
    }

    /// <summary>A material status and its value (control job output rules).</summary>
    public partial class DshStatusPara
    {
        public int status;
        public IntPtr value;
        public int format;
        internal readonly SecsItem item;

        internal DshStatusPara(int status, SecsItem item) { this.status = status; this.item = item; format = item.Format; value = Native.Copy(item); }
        ~DshStatusPara() { Native.Free(ref value); }
    }

    /// <summary>A list of strings; list += text appends.</summary>
    public partial class DshStrList
    {
        public int count;
        public string[] list = new string[0];

        public DshStrList() { }
        internal DshStrList(IEnumerable<string> l) { list = l.ToArray(); count = list.Length; }

        public static DshStrList operator +(DshStrList l, string s)
        {
            l = l ?? new DshStrList();
            l.list = l.list.Take(l.count).Concat(new[] { s ?? "" }).ToArray();
            l.count = l.list.Length;
            return l;
        }
    }

    /// <summary>S2F41 remote command: L,2 RCMD L,n (L,2 CPNAME CPVAL).</summary>
    public partial class DshRCmd
    {
        public string cmd = "";
        public int count;
        public DshObjPara[] list = new DshObjPara[0];
        /// <summary>For a list CPVAL, its elements (empty for other values).</summary>
        public DshObjParaList[] sub_list = new DshObjParaList[0];

        public int decode(ref DSHMSG msg)
        {
            return Dec.Run(ref msg, b =>
            {
                Dec.L(b, 2);
                cmd = Dec.Str(b[0]);
                list = Dec.L(b[1]).Items.Select(DshObjPara.Of).ToArray();
                sub_list = list.Select(p => new DshObjParaList(p.item.Format == SecsItem.L
                    ? p.item.Items.Select(x => new DshObjPara("", x)) : new DshObjPara[0])).ToArray();
                count = list.Length;
            });
        }
    }

    /// <summary>One S2F49 parameter, its list of values, or its list of named values.</summary>
    public partial class DshERCmdPara
    {
        public int count;
        /// <summary>1 when the value is a list of (L,2 CPNAME CEPVAL).</summary>
        public int multi_flag;
        public string cp_name = "";
        public DshObjPara[] para_list = new DshObjPara[0];
        public DshObjPara[] data_list = new DshObjPara[0];
    }

    /// <summary>S2F49 enhanced remote command: L,4 DATAID OBJSPEC RCMD L,n (L,2 CPNAME CEPVAL).</summary>
    public partial class DshERCmd
    {
        public string objspec = "";
        public string cmd = "";
        public int count;
        /// <summary>Each parameter: para_list[0] is the name with the whole value.</summary>
        public DshERCmdPara[] list = new DshERCmdPara[0];
        /// <summary>For a value that is a list of values: its values (data_list); else null.</summary>
        public DshERCmdPara[] sub_list = new DshERCmdPara[0];
        /// <summary>For a value that is a list of named values: those (para_list); else null.</summary>
        public DshERCmdPara[] mlist = new DshERCmdPara[0];

        public int decode(ref DSHMSG msg)
        {
            return Dec.Run(ref msg, b =>
            {
                Dec.L(b, 4);
                objspec = Dec.Str(b[1]);
                cmd = Dec.Str(b[2]);
                var ps = Dec.L(b[3]).Items;
                var l = new List<DshERCmdPara>(); var s = new List<DshERCmdPara>(); var m = new List<DshERCmdPara>();
                foreach (var p in ps)
                {
                    var op = DshObjPara.Of(p);
                    var v = op.item;
                    var e = new DshERCmdPara { cp_name = op.name, para_list = new[] { op }, count = 1 };
                    DshERCmdPara sub = null, multi = null;
                    if (v.Format == SecsItem.L && v.Count > 0 && v.Items.All(x => x.Format == SecsItem.L && x.Count == 2 && x[0].Format == SecsItem.A))
                    {
                        e.multi_flag = 1;
                        e.count = v.Count;
                        multi = new DshERCmdPara { cp_name = op.name, count = v.Count, para_list = v.Items.Select(DshObjPara.Of).ToArray() };
                    }
                    else if (v.Format == SecsItem.L)
                    {
                        e.count = v.Count;
                        sub = new DshERCmdPara { cp_name = op.name, count = v.Count, data_list = v.Items.Select(x => new DshObjPara("", x)).ToArray() };
                    }
                    l.Add(e); s.Add(sub); m.Add(multi);
                }
                list = l.ToArray(); sub_list = s.ToArray(); mlist = m.ToArray();
                count = list.Length;
            });
        }
    }

    /// <summary>S2F43 reset spooling: L,m (L,2 STRID L,n FCNID); each element's func_list holds the functions.</summary>
    public partial class DshSpoolList
    {
        public int count;
        public DshSpoolRspUnit[] list = new DshSpoolRspUnit[0];

        public int decode(ref DSHMSG msg)
        {
            return Dec.Run(ref msg, b =>
            {
                list = Dec.L(b).Items.Select(x => { Dec.L(x, 2); return new DshSpoolRspUnit { stream = Dec.Int(x[0]), func_list = Dec.Ints(x[1]) }; }).ToArray();
                if (list.Any(u => u.stream < 1 || u.stream > 127)) throw new FormatException("bad STRID");
                count = list.Length;
            });
        }
    }

    /// <summary>Carrier content map: LOTID and SUBSTID of each slot.</summary>
    public partial class DshContentMap
    {
        public int count;
        public string[] lotid_list = new string[0];
        public string[] subst_list = new string[0];
    }

    /// <summary>Carrier slot map: the state of each slot.</summary>
    public partial class DshSlotMap
    {
        public int count;
        public int[] slotid_list = new int[0];
    }

    /// <summary>One carrier attribute of S3F17. attr_index names it (0 ObjType, 1 ObjID, 2 Capacity, 3 CarrierAccessingStatus,
    /// 4 CarrierIDStatus, 5 ContentMap, 6 LocationID, 7 SlotMap, 8 SlotMapStatus, 9 SubstrateCount, 10 Usage; -1 other);
    /// the other fields hold every attribute of the message, defaults where it has none.</summary>
    public partial class DshCarActionPara
    {
        internal static readonly string[] names = { "ObjType", "ObjID", "Capacity", "CarrierAccessingStatus", "CarrierIDStatus",
            "ContentMap", "LocationID", "SlotMap", "SlotMapStatus", "SubstrateCount", "Usage" };

        public int attr_index = -1;
        public string attrid = "";
        public string objtype = "";
        public string objid = "";
        public int capacity;
        public int access_status;
        public int id_status;
        public int map_status;
        public int subst_count;
        public string location = "";
        public string usage = "";
        public DshContentMap content_map = new DshContentMap();
        public DshSlotMap slot_map = new DshSlotMap();

        internal DshCarActionPara Copy(int index, string id)
        {
            var c = (DshCarActionPara)MemberwiseClone();
            c.attr_index = index; c.attrid = id;
            return c;
        }
    }

    /// <summary>S3F17 carrier action: L,5 DATAID CARRIERACTION CARRIERID PTN L,n (L,2 CATTRID CATTRDATA).</summary>
    public partial class DshCarAction
    {
        /// <summary>Index of the action in E87 name order (11 ProceedWithCarrier); -1 for another action.</summary>
        public int caction_index = -1;
        public string caction = "";
        public string carid = "";
        /// <summary>The Capacity attribute, else the slot map's or content map's length, else comm.def carrier_capacity (25).</summary>
        public int default_capacity;
        public int count;
        public DshCarActionPara[] list = new DshCarActionPara[0];

        /// <summary>The E87 carrier actions in name order.</summary>
        internal static readonly string[] actions = { "Bind", "CancelBind", "CancelCarrier", "CancelCarrierAtPort",
            "CancelCarrierNotification", "CancelCarrierOut", "CarrierIn", "CarrierNotification", "CarrierOut",
            "CarrierReCreate", "CarrierRelease", "ProceedWithCarrier" };

        public int decode(ref DSHMSG msg)
        {
            return Dec.Run(ref msg, b =>
            {
                Dec.L(b, 5);
                caction = Dec.Str(b[1]);
                caction_index = Array.FindIndex(actions, a => string.Equals(a, caction, StringComparison.OrdinalIgnoreCase));
                carid = Dec.Str(b[2]);
                Dec.Int(b[3]);
                var attrs = Dec.L(b[4]).Items.Select(a => { Dec.L(a, 2); return new { id = Dec.Str(a[0]), v = a[1] }; }).ToList();
                var all = new DshCarActionPara();
                bool cap = false;
                foreach (var a in attrs)
                {
                    switch (Array.FindIndex(DshCarActionPara.names, n => string.Equals(n, a.id, StringComparison.OrdinalIgnoreCase)))
                    {
                        case 0: all.objtype = Dec.Str(a.v); break;
                        case 1: all.objid = Dec.Str(a.v); break;
                        case 2: all.capacity = Dec.Int(a.v); cap = true; break;
                        case 3: all.access_status = Dec.Int(a.v); break;
                        case 4: all.id_status = Dec.Int(a.v); break;
                        case 5:
                            var cm = Dec.L(a.v).Items.Select(x => { Dec.L(x, 2); return new { lot = Dec.Str(x[0]), sub = Dec.Str(x[1]) }; }).ToList();
                            all.content_map = new DshContentMap { count = cm.Count, lotid_list = cm.Select(x => x.lot).ToArray(), subst_list = cm.Select(x => x.sub).ToArray() };
                            break;
                        case 6: all.location = Dec.Str(a.v); break;
                        case 7:
                            var sm = Dec.Ints(a.v);
                            all.slot_map = new DshSlotMap { count = sm.Length, slotid_list = sm };
                            break;
                        case 8: all.map_status = Dec.Int(a.v); break;
                        case 9: all.subst_count = Dec.Int(a.v); break;
                        case 10: all.usage = Dec.Str(a.v); break;
                    }
                }
                int dflt;
                string conf = DshEngine.current == null ? "25" : DshEngine.current.cfg.CommValue("carrier_capacity", "25");
                default_capacity = cap ? all.capacity : all.slot_map.count > 0 ? all.slot_map.count
                                 : all.content_map.count > 0 ? all.content_map.count : int.TryParse(conf, out dflt) ? dflt : 25;
                if (!cap) all.capacity = default_capacity;
                list = attrs.Select(a => all.Copy(Array.FindIndex(DshCarActionPara.names, n => string.Equals(n, a.id, StringComparison.OrdinalIgnoreCase)), a.id)).ToArray();
                count = list.Length;
            });
        }

        /// <summary>Position in list of the first attribute with that attr_index; -1 when absent.</summary>
        public int get_attr_pos(int attr_index) { return Array.FindIndex(list, p => p.attr_index == attr_index); }
    }

    /// <summary>S3F23 port group action: L,3 PGRPACTION PORTGRPNAME L,m (L,2 PARAMNAME PARAMVAL).</summary>
    public partial class DshPortGroupAction
    {
        public string action = "";
        public string group_name = "";
        public int count;
        public DshObjPara[] list = new DshObjPara[0];

        public int decode(ref DSHMSG msg)
        {
            return Dec.Run(ref msg, b =>
            {
                Dec.L(b, 3);
                action = Dec.Str(b[0]); group_name = Dec.Str(b[1]);
                list = Dec.L(b[2]).Items.Select(DshObjPara.Of).ToArray();
                count = list.Length;
            });
        }
    }

    /// <summary>S3F25 port action: L,3 PORTACTION PTN L,m (L,2 PARAMNAME PARAMVAL).</summary>
    public partial class DshPortAction
    {
        public string action = "";
        public int port;
        public int count;
        public DshObjPara[] list = new DshObjPara[0];

        public int decode(ref DSHMSG msg)
        {
            return Dec.Run(ref msg, b =>
            {
                Dec.L(b, 3);
                action = Dec.Str(b[0]); port = Dec.Int(b[1]);
                list = Dec.L(b[2]).Items.Select(DshObjPara.Of).ToArray();
                count = list.Length;
            });
        }
    }

    /// <summary>S3F27 change access: L,2 ACCESSMODE L,n PTN.</summary>
    public partial class DshPortAccess
    {
        public int mode;
        public int count;
        public int[] port_list = new int[0];

        public int decode(ref DSHMSG msg)
        {
            return Dec.Run(ref msg, b => { Dec.L(b, 2); mode = Dec.Int(b[0]); port_list = Dec.Ints(b[1]); count = port_list.Length; });
        }
    }

    /// <summary>S7F1 process program load inquire: L,2 PPID LENGTH.</summary>
    public partial class DshPPI
    {
        public string id = "";
        public long length;

        public int decode(ref DSHMSG msg) { return Dec.Run(ref msg, b => { Dec.L(b, 2); id = Dec.Str(b[0]); length = Dec.Num(b[1]); }); }
    }

    /// <summary>S10F5 terminal display, multi-block: L,2 TID L,n TEXT.</summary>
    public partial class DshTermMultiMsg
    {
        public int tid;
        public int count;
        public string[] list = new string[0];

        public int decode(ref DSHMSG msg) { return Dec.Run(ref msg, b => { Dec.L(b, 2); tid = Dec.Int(b[0]); list = Dec.Strs(b[1]); count = list.Length; }); }
    }

    /// <summary>S15F3 recipe namespace action: L,2 RMNSSPEC RMNSCMD.</summary>
    public partial class DshRecipeNameAction
    {
        public string rcpid = "";
        public int cmd;

        public int decode(ref DSHMSG msg) { return Dec.Run(ref msg, b => { Dec.L(b, 2); rcpid = Dec.Str(b[0]); cmd = Dec.Int(b[1]); }); }
    }

    /// <summary>S15F5 recipe namespace rename: L,2 RMNSSPEC RMNEWNS.</summary>
    public partial class DshRecipeRename
    {
        public string rcpid = "";
        public string new_rcpid = "";

        public int decode(ref DSHMSG msg) { return Dec.Run(ref msg, b => { Dec.L(b, 2); rcpid = Dec.Str(b[0]); new_rcpid = Dec.Str(b[1]); }); }

        /// <summary>Renames the stored recipe rcpid to new_rcpid: 0, or negative when it is unknown or the new id is taken.</summary>
        public int do_rename() { return DshEngine.obj_rename(DshRecipe.KIND, rcpid, new_rcpid, it => DshRecipe.renamed(it, new_rcpid)); }
    }

    /// <summary>S15F17 recipe retrieve: L,2 RCPSPEC RCPSECCODE.</summary>
    public partial class DshRecipeRetrieve
    {
        public string rcpid = "";
        public int seccode;

        public int decode(ref DSHMSG msg) { return Dec.Run(ref msg, b => { Dec.L(b, 2); rcpid = Dec.Str(b[0]); seccode = Dec.Int(b[1]); }); }
    }

    /// <summary>S16F5 process job command: L,4 DATAID PRJOBID PRCMDNAME L,n (L,2 CPNAME CPVAL).</summary>
    public partial class DshPrjCmd
    {
        public string prjid = "";
        public string cmd = "";
        public int count;
        public DshObjPara[] list = new DshObjPara[0];

        public int decode(ref DSHMSG msg)
        {
            return Dec.Run(ref msg, b =>
            {
                Dec.L(b, 4);
                prjid = Dec.Str(b[1]); cmd = Dec.Str(b[2]);
                list = Dec.L(b[3]).Items.Select(DshObjPara.Of).ToArray();
                count = list.Length;
            });
        }
    }

    /// <summary>S16F15 multiple process job create: L,2 DATAID L,n (one S16F11 job without DATAID).</summary>
    public partial class DshMultiPrj
    {
        public int count;
        public DshPrj[] list = new DshPrj[0];

        public int decode(ref DSHMSG msg)
        {
            return Dec.Run(ref msg, b =>
            {
                Dec.L(b, 2);
                list = Dec.L(b[1]).Items.Select(j => { var p = new DshPrj(true); p.parse_job(j); return p; }).ToArray();
                count = list.Length;
            });
        }
    }

    /// <summary>S16F17 process job dequeue: L,n PRJOBID.</summary>
    public partial class DshPrjIdList
    {
        public int count;
        public string[] list = new string[0];

        public int decode(ref DSHMSG msg) { return Dec.Run(ref msg, b => { list = Dec.Strs(b); count = list.Length; }); }
    }

    /// <summary>S16F27 control job command: L,3 CTLJOBID CTLJOBCMD L,2 CPNAME CPVAL (or L,0).</summary>
    public partial class DshCjCmd
    {
        public string cjid = "";
        public int cmd;
        public bool para_flag;
        public DshObjPara obj_para;

        public int decode(ref DSHMSG msg)
        {
            return Dec.Run(ref msg, b =>
            {
                Dec.L(b, 3);
                cjid = Dec.Str(b[0]); cmd = Dec.Int(b[1]);
                para_flag = Dec.L(b[2]).Count == 2;
                obj_para = para_flag ? DshObjPara.Of(b[2]) : null;
                if (!para_flag && b[2].Count != 0) throw new FormatException("bad command parameter");
            });
        }
    }
}
