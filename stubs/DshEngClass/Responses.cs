// Stand-in for the vendor's GEM engine (part: replies to host primaries and their acknowledge and error data).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

#pragma warning disable 0414 // the debug counter fields only count constructions

namespace DshEngClass
{
    internal static class Rsp
    {
        public static int Send(uint trid, int function, SecsItem body)
        {
            var eng = DshEngine.current;
            return eng == null ? DshEngine.E_PARAM : eng.reply(trid, function, body);
        }

        public static SecsItem B(int v) { return SecsItem.Binary((byte)v); }
        public static SecsItem U1(int v) { return SecsItem.Number(SecsItem.U1, (byte)v); }
        public static SecsItem U4(long v) { return SecsItem.Number(SecsItem.U4, (uint)v); }
        public static SecsItem Bool(bool v) { return SecsItem.Raw(SecsItem.BOOLEAN, new[] { (byte)(v ? 1 : 0) }); }

        /// <summary>L,n (L,2 ERRCODE ERRTEXT).</summary>
        public static SecsItem Errors(IEnumerable<DshErrInfo> l) { return SecsItem.List(l.Select(e => SecsItem.List(U4(e.errcode), SecsItem.Ascii(e.errtext)))); }

        public static List<DshErrInfo> ParseErrors(SecsItem l)
        {
            return Dec.L(l).Items.Select(e => { Dec.L(e, 2); return new DshErrInfo(Dec.Int(e[0]), Dec.Str(e[1])); }).ToList();
        }
    }

    /// <summary>An error code and its text.</summary>
    public partial class DshErrInfo
    {
        public int errcode;
        public string errtext = "";
        internal DshErrInfo(int errcode, string errtext) { this.errcode = errcode; this.errtext = errtext ?? ""; }
    }

    /// <summary>A port's error code and text (S3F28).</summary>
    public partial class DshPortErrInfo
    {
        public int port;
        public int errcode;
        public string errtext = "";
    }

    /// <summary>A command parameter's acknowledge (S2F42, S2F50).</summary>
    public partial class DshCpAck
    {
        public string cp_name = "";
        public int cp_ack;
    }

    public partial class DshRCmdRsp
    {
        public int hcack;
        public int count;
        public DshCpAck[] list = new DshCpAck[0];

        public DshRCmdRsp(int hcack) { this.hcack = hcack; }

        public void add_ack(string cp_name, int cp_ack)
        {
            list = list.Concat(new[] { new DshCpAck { cp_name = cp_name ?? "", cp_ack = cp_ack } }).ToArray();
            count = list.Length;
        }

        /// <summary>L,2 HCACK L,n (L,2 CPNAME CPACK).</summary>
        internal SecsItem Item()
        {
            return SecsItem.List(Rsp.B(hcack), SecsItem.List(list.Take(count).Select(a => SecsItem.List(SecsItem.Ascii(a.cp_name), Rsp.B(a.cp_ack)))));
        }
    }

    /// <summary>One stream of a spooling list or reply: its functions are func_list (or func alone when the list is unset).</summary>
    public partial class DshSpoolRspUnit
    {
        public int strack;
        public int stream;
        public int[] func_list;
        public int func;

        public int count { get { return func_list == null ? 0 : func_list.Length; } }

        internal int[] functions() { return func_list != null ? (int[])func_list.Clone() : func != 0 ? new[] { func } : new int[0]; }
    }

    public partial class DshSpoolRsp
    {
        public int rsack;
        public int count;
        public DshSpoolRspUnit[] list = new DshSpoolRspUnit[0];

        public DshSpoolRsp(int rspack) { rsack = rspack; }

        /// <summary>Adds a copy of the unit as it is now.</summary>
        public void add(DshSpoolRspUnit unit)
        {
            var u = new DshSpoolRspUnit { strack = unit.strack, stream = unit.stream, func = unit.func, func_list = unit.functions() };
            list = list.Concat(new[] { u }).ToArray();
            count = list.Length;
        }
    }

    public partial class DshCarActionRsp
    {
        public int caack;
        public int count;
        public DshErrInfo[] list = new DshErrInfo[0];

        public DshCarActionRsp() { }
        public DshCarActionRsp(int caack) { this.caack = caack; }

        public void add_error(int errcode, string errtext) { list = list.Concat(new[] { new DshErrInfo(errcode, errtext) }).ToArray(); count = list.Length; }
    }

    public partial class DshPortActionRsp
    {
        public int caack;
        public int count;
        public DshErrInfo[] list = new DshErrInfo[0];

        public DshPortActionRsp(int caack) { this.caack = caack; }

        public void add_error(int errcode, string errtext) { list = list.Concat(new[] { new DshErrInfo(errcode, errtext) }).ToArray(); count = list.Length; }
    }

    public partial class DshPortAccessRsp
    {
        public int caack;
        public int count;
        public DshPortErrInfo[] list = new DshPortErrInfo[0];

        /// <summary>err_count: how many errors are expected (the list grows as they are added).</summary>
        public DshPortAccessRsp(int caack, int err_count) { this.caack = caack; list = new DshPortErrInfo[0]; }

        public void add_error(int port, int errcode, string errtext)
        {
            list = list.Concat(new[] { new DshPortErrInfo { port = port, errcode = errcode, errtext = errtext ?? "" } }).ToArray();
            count = list.Length;
        }
    }

    /// <summary>Reply data of S14F10 / S14F12: the object's specifier and attributes, OBJACK and errors.</summary>
    public partial class DshS14Rsp : IDisposable
    {
        readonly int dbg = DshDebug.on_new(typeof(DshS14Rsp));
        public int objack;
        public int count;
        public DshErrInfo[] list = new DshErrInfo[0];
        string objspec = "";
        List<SecsItem> attrs = new List<SecsItem>();

        public void init_set(DshCj cj, int objack)
        {
            this.objack = objack;
            objspec = cj == null ? "" : cj.objspec;
            attrs = cj == null ? new List<SecsItem>() : cj.attr_items();
        }

        public void add_error(int errcode, string errtext) { list = list.Concat(new[] { new DshErrInfo(errcode, errtext) }).ToArray(); count = list.Length; }

        public void Dispose() { DshDebug.on_dispose(typeof(DshS14Rsp)); }

        internal SecsItem Attrs() { return SecsItem.List(attrs); }
        internal SecsItem Ack() { return SecsItem.List(Rsp.U1(objack), Rsp.Errors(list.Take(count))); }
        internal string Objspec { get { return objspec; } }
    }

    /// <summary>S15 acknowledge data: RMACK and errors, with RMSPACE (S15F8) and RCPSTAT/RCPVERS (S15F10) of a reply.</summary>
    public partial class DshS15Rsp : IDisposable
    {
        readonly int dbg = DshDebug.on_new(typeof(DshS15Rsp));
        public int rmack;
        public long rmspace;
        public int rcpstate;
        public string rcpver = "";
        public int count;
        public DshErrInfo[] list = new DshErrInfo[0];

        public DshS15Rsp(int rmack) { this.rmack = rmack; }

        public void add_error(int errcode, string errtext) { list = list.Concat(new[] { new DshErrInfo(errcode, errtext) }).ToArray(); count = list.Length; }

        public void Dispose() { DshDebug.on_dispose(typeof(DshS15Rsp)); }

        /// <summary>L,2 RMACK L,n (L,2 ERRCODE ERRTEXT).</summary>
        internal SecsItem Ack() { return SecsItem.List(Rsp.U1(rmack), Rsp.Errors(list.Take(count))); }

        internal void take_ack(SecsItem ack)
        {
            Dec.L(ack, 2);
            rmack = Dec.Int(ack[0]);
            list = Rsp.ParseErrors(ack[1]).ToArray();
            count = list.Length;
        }
    }

    /// <summary>A recipe section: its name and attributes.</summary>
    public partial class DshRcpSection
    {
        public string secnm = "";
        public int attr_count;
        public DshObjPara[] attr_list = new DshObjPara[0];

        internal static DshRcpSection Of(SecsItem s)
        {
            Dec.L(s, 2);
            var a = Dec.L(s[1]).Items.Select(DshObjPara.Of).ToArray();
            return new DshRcpSection { secnm = Dec.Str(s[0]), attr_list = a, attr_count = a.Length };
        }

        internal SecsItem Item() { return SecsItem.List(SecsItem.Ascii(secnm), SecsItem.List(attr_list.Take(attr_count).Select(p => p.Pair()))); }
    }

    /// <summary>S15F18 recipe retrieve data: L,4 (L,2 RCPSECNM attrs | L,0) RCPBODY L,n sections (L,2 RMACK errors).</summary>
    public partial class DshRcpS15F18Rsp : IDisposable
    {
        readonly int dbg = DshDebug.on_new(typeof(DshRcpS15F18Rsp));
        public DshRcpSection m_secnm;
        public string rcpbody = "";
        public int s_count;
        public DshRcpSection[] secnm_list = new DshRcpSection[0];
        public int rmack;
        public int err_count;
        public DshErrInfo[] err_list = new DshErrInfo[0];

        /// <summary>body_flag non-zero: rcpbody is the content of the file name (from the working directory);
        /// status is RMACK.</summary>
        public int set_init_info(int body_flag, string name, int status)
        {
            rmack = status;
            rcpbody = "";
            if (body_flag == 0 || string.IsNullOrEmpty(name)) return 0;
            string path = name.Replace('\\', '/');
            try { rcpbody = File.ReadAllText(path); return 0; }
            catch (Exception e) when (e is IOException || e is UnauthorizedAccessException) { return DshEngine.E_NOT_FOUND; }
        }

        public void add_err(int errcode, string errtext) { err_list = err_list.Concat(new[] { new DshErrInfo(errcode, errtext) }).ToArray(); err_count = err_list.Length; }

        public void Dispose() { DshDebug.on_dispose(typeof(DshRcpS15F18Rsp)); }

        internal SecsItem Item()
        {
            return SecsItem.List(m_secnm == null ? SecsItem.List() : m_secnm.Item(), SecsItem.Ascii(rcpbody),
                SecsItem.List(secnm_list.Take(s_count).Select(s => s.Item())),
                SecsItem.List(Rsp.U1(rmack), Rsp.Errors(err_list.Take(err_count))));
        }

        internal void take(SecsItem b)
        {
            Dec.L(b, 4);
            m_secnm = b[0].Count == 0 ? null : DshRcpSection.Of(b[0]);
            rcpbody = Dec.Str(b[1]);
            secnm_list = Dec.L(b[2]).Items.Select(DshRcpSection.Of).ToArray();
            s_count = secnm_list.Length;
            Dec.L(b[3], 2);
            rmack = Dec.Int(b[3][0]);
            err_list = Rsp.ParseErrors(b[3][1]).ToArray();
            err_count = err_list.Length;
        }
    }

    public partial class DshS16Rsp
    {
        public string prjid = "";
        public int acka;
        public int count;
        public DshErrInfo[] list = new DshErrInfo[0];

        public DshS16Rsp(string prjid, int acka) { this.prjid = prjid ?? ""; this.acka = acka; }

        public void add_error(int errcode, string errtext) { list = list.Concat(new[] { new DshErrInfo(errcode, errtext) }).ToArray(); count = list.Length; }

        /// <summary>L,2 PRJOBID L,2 ACKA L,n (L,2 ERRCODE ERRTEXT).</summary>
        internal SecsItem Item() { return SecsItem.List(SecsItem.Ascii(prjid), SecsItem.List(Rsp.Bool(acka != 0), Rsp.Errors(list.Take(count)))); }
    }

    public partial class DshS16MultiPrjRsp
    {
        /// <summary>The process job ids of the reply: prjid += id appends one.</summary>
        public DshStrList prjid = new DshStrList();
        public int acka;
        public int err_count;
        public DshErrInfo[] err_list = new DshErrInfo[0];

        public DshS16MultiPrjRsp(int acka) { this.acka = acka; }

        public int prj_count { get { return prjid == null ? 0 : prjid.count; } }
        public string[] prj_list { get { return prjid == null ? new string[0] : prjid.list; } }

        public void add_error(int errcode, string errtext) { err_list = err_list.Concat(new[] { new DshErrInfo(errcode, errtext) }).ToArray(); err_count = err_list.Length; }

        /// <summary>L,2 L,m PRJOBID L,2 ACKA L,n (L,2 ERRCODE ERRTEXT).</summary>
        internal SecsItem Item()
        {
            return SecsItem.List(SecsItem.List(prj_list.Take(prj_count).Select(SecsItem.Ascii)),
                SecsItem.List(Rsp.Bool(acka != 0), Rsp.Errors(err_list.Take(err_count))));
        }
    }

    public partial class DshS16F27Rsp
    {
        public int acka;
        public bool err_flag;
        public int errcode;
        public string errtext = "";

        public DshS16F27Rsp(int acka) { this.acka = acka; }
        public DshS16F27Rsp(int acka, int errcode, string errtext) { this.acka = acka; err_flag = true; this.errcode = errcode; this.errtext = errtext ?? ""; }

        /// <summary>L,2 ACKA (L,2 ERRCODE ERRTEXT | L,0).</summary>
        internal SecsItem Item()
        {
            return SecsItem.List(Rsp.Bool(acka != 0), err_flag ? SecsItem.List(Rsp.U4(errcode), SecsItem.Ascii(errtext)) : SecsItem.List());
        }
    }

    // ---- the replies ----

    public partial class DshS1F16Response { public int response(uint trid, int oflack) { return Rsp.Send(trid, 16, Rsp.B(oflack)); } }
    public partial class DshS1F18Response { public int response(uint trid, int onlack) { return Rsp.Send(trid, 18, Rsp.B(onlack)); } }
    public partial class DshS2F24Response { public int response(uint trid, int tiaack) { return Rsp.Send(trid, 24, Rsp.B(tiaack)); } }
    public partial class DshS2F42Response { public int response(uint trid, ref DshRCmdRsp ack) { return Rsp.Send(trid, 42, ack.Item()); } }
    public partial class DshS2F50Response { public int response(uint trid, ref DshRCmdRsp ack) { return Rsp.Send(trid, 50, ack.Item()); } }

    public partial class DshS2F44Response
    {
        /// <summary>L,2 RSPACK L,m (L,3 STRID STRACK L,n FCNID).</summary>
        public int response(uint trid, ref DshSpoolRsp ack)
        {
            var units = ack.list.Take(ack.count).Select(u => SecsItem.List(Rsp.U1(u.stream), Rsp.B(u.strack),
                SecsItem.List(u.functions().Select(f => Rsp.U1(f)))));
            return Rsp.Send(trid, 44, SecsItem.List(Rsp.B(ack.rsack), SecsItem.List(units)));
        }
    }

    public partial class DshS3F18Response
    {
        /// <summary>L,2 CAACK L,n (L,2 ERRCODE ERRTEXT).</summary>
        public int response(uint trid, ref DshCarActionRsp ack) { return Rsp.Send(trid, 18, SecsItem.List(Rsp.U1(ack.caack), Rsp.Errors(ack.list.Take(ack.count)))); }
    }

    public partial class DshS3F24Response
    {
        public int response(uint trid, ref DshPortActionRsp ack) { return Rsp.Send(trid, 24, SecsItem.List(Rsp.U1(ack.caack), Rsp.Errors(ack.list.Take(ack.count)))); }
    }

    public partial class DshS3F26Response
    {
        public int response(uint trid, ref DshPortActionRsp ack) { return Rsp.Send(trid, 26, SecsItem.List(Rsp.U1(ack.caack), Rsp.Errors(ack.list.Take(ack.count)))); }
    }

    public partial class DshS3F28Response
    {
        /// <summary>L,2 CAACK L,n (L,3 PTN ERRCODE ERRTEXT).</summary>
        public int response(uint trid, ref DshPortAccessRsp ack)
        {
            var errs = ack.list.Take(ack.count).Select(e => SecsItem.List(Rsp.U1(e.port), Rsp.U4(e.errcode), SecsItem.Ascii(e.errtext)));
            return Rsp.Send(trid, 28, SecsItem.List(Rsp.U1(ack.caack), SecsItem.List(errs)));
        }
    }

    public partial class DshS7F2Response { public int response(uint trid, int ppgnt) { return Rsp.Send(trid, 2, Rsp.B(ppgnt)); } }

    public partial class DshS7F6Response
    {
        /// <summary>L,2 PPID PPBODY; L,0 (not available) for an empty ppid.</summary>
        public int response(uint trid, string ppid, string ppbody)
        {
            return Rsp.Send(trid, 6, string.IsNullOrEmpty(ppid) ? SecsItem.List() : SecsItem.List(SecsItem.Ascii(ppid), SecsItem.Ascii(ppbody)));
        }
    }

    public partial class DshS7F24Response { public int response(uint trid, int ackc7) { return Rsp.Send(trid, 24, Rsp.B(ackc7)); } }

    public partial class DshS7F26Response
    {
        /// <summary>The stored formatted process program fppid as L,4 PPID MDLN SOFTREV L,c (L,2 CCODE L,p PPARM); L,0 when unknown.</summary>
        public int response(uint trid, string fppid)
        {
            var f = new DshFPP();
            int ei = f.get(fppid);
            var body = ei < 0 ? SecsItem.List() : f.message_item();
            f.Dispose();
            return Rsp.Send(trid, 26, body);
        }
    }

    public partial class DshS10F6Response { public int response(uint trid, int ackc10) { return Rsp.Send(trid, 6, Rsp.B(ackc10)); } }

    public partial class DshS14F10Response
    {
        /// <summary>L,3 OBJSPEC L,a (L,2 ATTRID ATTRDATA) L,2 OBJACK L,p (L,2 ERRCODE ERRTEXT).</summary>
        public int response(uint trid, ref DshS14Rsp ack) { return Rsp.Send(trid, 10, SecsItem.List(SecsItem.Ascii(ack.Objspec), ack.Attrs(), ack.Ack())); }
    }

    public partial class DshS14F12Response
    {
        /// <summary>L,2 L,a (L,2 ATTRID ATTRDATA) L,2 OBJACK L,p (L,2 ERRCODE ERRTEXT).</summary>
        public int response(uint trid, ref DshS14Rsp ack) { return Rsp.Send(trid, 12, SecsItem.List(ack.Attrs(), ack.Ack())); }
    }

    public partial class DshS15F4Response { public int response(uint trid, ref DshS15Rsp ack) { return Rsp.Send(trid, 4, ack.Ack()); } }
    public partial class DshS15F6Response { public int response(uint trid, ref DshS15Rsp ack) { return Rsp.Send(trid, 6, ack.Ack()); } }

    public partial class DshS15F14Response
    {
        /// <summary>L,3 RCPSPEC L,n (L,2 RCPATTRID RCPATTRDATA) L,2 RMACK errors, for the recipe of the last S15F13 decoded.</summary>
        public int response(uint trid, ref DshS15Rsp ack)
        {
            var r = DshRecipe.last_decoded;   // decoded by this handler thread
            return Rsp.Send(trid, 14, SecsItem.List(SecsItem.Ascii(r == null ? "" : r.rcpid),
                SecsItem.List(r == null ? new SecsItem[0] : r.attr_list.Take(r.attr_count).Select(p => p.Pair())), ack.Ack()));
        }
    }

    public partial class DshS15F18Response { public int response(uint trid, ref DshRcpS15F18Rsp rsp) { return Rsp.Send(trid, 18, rsp.Item()); } }
    public partial class DshS16F6Response { public int response(uint trid, ref DshS16Rsp ack) { return Rsp.Send(trid, 6, ack.Item()); } }
    public partial class DshS16F12Response { public int response(uint trid, ref DshS16Rsp ack) { return Rsp.Send(trid, 12, ack.Item()); } }
    public partial class DshS16F16Response { public int response(uint trid, ref DshS16MultiPrjRsp ack) { return Rsp.Send(trid, 16, ack.Item()); } }
    public partial class DshS16F18Response { public int response(uint trid, DshS16MultiPrjRsp ack) { return Rsp.Send(trid, 18, ack.Item()); } }
    public partial class DshS16F28Response { public int response(uint trid, ref DshS16F27Rsp ack) { return Rsp.Send(trid, 28, ack.Item()); } }
}
