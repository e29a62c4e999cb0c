// Stand-in for the vendor's GEM engine (part: equipment primaries of streams 7 and 15 and the replies they wait for).
using System;
using System.Threading;

namespace DshEngClass
{
    internal static class Snd
    {
        /// <summary>Sends a primary and waits for its reply (T3); take reads the reply body. 0, or a negative error
        /// (not communicating, T3, or a reply of another layout).</summary>
        public static int Wait(int s, int f, SecsItem body, Action<SecsItem> take)
        {
            var eng = DshEngine.current;
            if (eng == null) return DshEngine.E_PARAM;
            HsmsMessage r;
            int ei = eng.send_primary(s, f, body, out r);
            if (ei < 0) return ei;
            SecsItem b;
            try { b = r.Item; } catch (FormatException) { return DshEngine.E_PARAM; }
            return b == null ? DshEngine.E_PARAM : Dec.Run(b, take);
        }

        /// <summary>Callback mode: 0 and work (the exchange and the callback) on an engine thread, or a negative
        /// error at once when nothing can be sent.</summary>
        public static int Async(string name, Action work)
        {
            var eng = DshEngine.current;
            int ei = eng == null ? DshEngine.E_PARAM : eng.can_send();
            if (ei < 0) return ei;
            new Thread(() => work()) { IsBackground = true, Name = name }.Start();
            return 0;
        }
    }

    public partial class DshEngine
    {
        /// <summary>0 when a primary can go out now, else why not.</summary>
        internal int can_send()
        {
            var h = hsms;
            if (h == null || !h.Selected) return E_NOT_SELECTED;
            lock (sync) return comm_state == 2 ? 0 : E_NOT_COMMUNICATING;
        }

        internal uint new_dataid() { return (uint)Interlocked.Increment(ref next_dataid); }
    }

    /// <summary>S7F23 formatted process program send; S7F24 ACKC7.</summary>
    public partial class DshS7F23Send : IDisposable
    {
        readonly SecsItem body;

        /// <summary>Takes the program as it is now.</summary>
        public DshS7F23Send(ref DshFPP fpp) { DshDebug.on_new(typeof(DshS7F23Send)); body = fpp == null ? null : fpp.message_item(); }
        public void Dispose() { DshDebug.on_dispose(typeof(DshS7F23Send)); }

        int exchange(out int ackc7)
        {
            int a = 0;
            int ei = body == null ? DshEngine.E_PARAM : Snd.Wait(7, 23, body, b => a = Dec.Int(b));
            ackc7 = a;
            return ei;
        }

        public int send(ref int ackc7, DshCallback.callback_s7f23 cb, uint upara)
        {
            return Snd.Async("S7F23", () => { int a; int ei = exchange(out a); cb(ei, ref a, upara); });
        }

        public int send_wait(ref int ackc7) { int a; int ei = exchange(out a); ackc7 = a; return ei; }
    }

    /// <summary>S7F25 formatted process program request; the S7F26 program is decoded into the caller's DshFPP.</summary>
    public partial class DshS7F25Send : IDisposable
    {
        readonly string ppid;

        public DshS7F25Send(string ppid) { DshDebug.on_new(typeof(DshS7F25Send)); this.ppid = ppid ?? ""; }
        public void Dispose() { DshDebug.on_dispose(typeof(DshS7F25Send)); }

        /// <summary>0, E_NOT_FOUND when the host has no such program (L,0), or another negative error.</summary>
        int exchange(DshFPP into)
        {
            bool none = false;
            int ei = Snd.Wait(7, 25, SecsItem.Ascii(ppid), b => { if (b.Format == SecsItem.L && b.Count == 0) none = true; else into.parse_message(b); });
            return ei == 0 && none ? DshEngine.E_NOT_FOUND : ei;
        }

        public int send(ref DshFPP reply, DshCallback.callback_s7f25 cb, uint upara)
        {
            var into = reply;
            if (into == null) return DshEngine.E_PARAM;
            return Snd.Async("S7F25", () => { int ei = exchange(into); cb(ei, ref into, upara); });
        }

        public int send_wait(ref DshFPP reply) { return reply == null ? DshEngine.E_PARAM : exchange(reply); }
    }

    /// <summary>S15F3 recipe namespace action (L,2 RMNSSPEC RMNSCMD); S15F4 L,2 RMACK errors.</summary>
    public partial class DshS15F3Send : IDisposable
    {
        public string rcpid = "";

        public DshS15F3Send() { DshDebug.on_new(typeof(DshS15F3Send)); }
        public void Dispose() { DshDebug.on_dispose(typeof(DshS15F3Send)); }

        SecsItem body(string id, int cmd) { rcpid = id ?? ""; return SecsItem.List(SecsItem.Ascii(rcpid), SecsItem.Number(SecsItem.U1, (byte)cmd)); }

        public int send(string rcpid, int rmnscmd, ref DshS15Rsp rsp, DshCallback.callback_s15f3 cb, uint upara)
        {
            var b = body(rcpid, rmnscmd); var r = rsp;
            if (r == null) return DshEngine.E_PARAM;
            return Snd.Async("S15F3", () => { int ei = Snd.Wait(15, 3, b, r.take_ack); cb(ei, ref r, upara); });
        }

        public int send_wait(string rcpid, int rmnscmd, ref DshS15Rsp rsp) { return rsp == null ? DshEngine.E_PARAM : Snd.Wait(15, 3, body(rcpid, rmnscmd), rsp.take_ack); }
    }

    /// <summary>S15F5 recipe namespace rename (L,2 RMNSSPEC RMNEWNS); S15F6 L,2 RMACK errors.</summary>
    public partial class DshS15F5Send : IDisposable
    {
        public string rcpid = "";

        public DshS15F5Send() { DshDebug.on_new(typeof(DshS15F5Send)); }
        public void Dispose() { DshDebug.on_dispose(typeof(DshS15F5Send)); }

        SecsItem body(string id, string new_id) { rcpid = id ?? ""; return SecsItem.List(SecsItem.Ascii(rcpid), SecsItem.Ascii(new_id)); }

        public int send(string rcpid, string new_rcpid, ref DshS15Rsp rsp, DshCallback.callback_s15f5 cb, uint upara)
        {
            var b = body(rcpid, new_rcpid); var r = rsp;
            if (r == null) return DshEngine.E_PARAM;
            return Snd.Async("S15F5", () => { int ei = Snd.Wait(15, 5, b, r.take_ack); cb(ei, ref r, upara); });
        }

        public int send_wait(string rcpid, string new_rcpid, ref DshS15Rsp rsp) { return rsp == null ? DshEngine.E_PARAM : Snd.Wait(15, 5, body(rcpid, new_rcpid), rsp.take_ack); }
    }

    /// <summary>S15F7 recipe space request (RMNSSPEC); S15F8 L,2 RMSPACE (L,2 RMACK errors).</summary>
    public partial class DshS15F7Send : IDisposable
    {
        public DshS15F7Send() { DshDebug.on_new(typeof(DshS15F7Send)); }
        public void Dispose() { DshDebug.on_dispose(typeof(DshS15F7Send)); }

        static void take(DshS15Rsp r, SecsItem b) { Dec.L(b, 2); r.rmspace = Dec.Num(b[0]); r.take_ack(b[1]); }

        public int send(string rcpid, ref DshS15Rsp rsp, DshCallback.callback_s15f7 cb, uint upara)
        {
            var r = rsp;
            if (r == null) return DshEngine.E_PARAM;
            return Snd.Async("S15F7", () => { int ei = Snd.Wait(15, 7, SecsItem.Ascii(rcpid), b => take(r, b)); cb(ei, ref r, upara); });
        }

        public int send_wait(string rcpid, ref DshS15Rsp rsp)
        {
            var r = rsp;
            return r == null ? DshEngine.E_PARAM : Snd.Wait(15, 7, SecsItem.Ascii(rcpid), b => take(r, b));
        }
    }

    /// <summary>S15F9 recipe status request (RCPSPEC); S15F10 L,3 RCPSTAT RCPVERS (L,2 RMACK errors).</summary>
    public partial class DshS15F9Send : IDisposable
    {
        public DshS15F9Send() { DshDebug.on_new(typeof(DshS15F9Send)); }
        public void Dispose() { DshDebug.on_dispose(typeof(DshS15F9Send)); }

        static void take(DshS15Rsp r, SecsItem b) { Dec.L(b, 3); r.rcpstate = Dec.Int(b[0]); r.rcpver = Dec.Str(b[1]); r.take_ack(b[2]); }

        public int send(string rcpid, ref DshS15Rsp rsp, DshCallback.callback_s15f9 cb, uint upara)
        {
            var r = rsp;
            if (r == null) return DshEngine.E_PARAM;
            return Snd.Async("S15F9", () => { int ei = Snd.Wait(15, 9, SecsItem.Ascii(rcpid), b => take(r, b)); cb(ei, ref r, upara); });
        }

        public int send_wait(string rcpid, ref DshS15Rsp rsp)
        {
            var r = rsp;
            return r == null ? DshEngine.E_PARAM : Snd.Wait(15, 9, SecsItem.Ascii(rcpid), b => take(r, b));
        }
    }

    /// <summary>S15F13 recipe create (update non-zero: update): L,5 DATAID RCPUPDT RCPSPEC attrs RCPBODY;
    /// S15F14 L,3 RCPSPEC attrs (L,2 RMACK errors).</summary>
    public partial class DshS15F13Send : IDisposable
    {
        readonly DshRecipe rcp;
        readonly bool update;

        public DshS15F13Send(int update, ref DshRecipe rcp) { DshDebug.on_new(typeof(DshS15F13Send)); this.update = update != 0; this.rcp = rcp; }
        public void Dispose() { DshDebug.on_dispose(typeof(DshS15F13Send)); }

        SecsItem body() { return rcp.message_item((int)DshEngine.current.new_dataid(), update); }
        static void take(DshS15Rsp r, SecsItem b) { Dec.L(b, 3); r.take_ack(b[2]); }

        public int send_s15f13(ref DshS15Rsp rsp, DshCallback.callback_s15f13 cb, uint upara)
        {
            var r = rsp;
            if (r == null || rcp == null || DshEngine.current == null) return DshEngine.E_PARAM;
            var b = body();
            return Snd.Async("S15F13", () => { int ei = Snd.Wait(15, 13, b, x => take(r, x)); cb(ei, ref r, upara); });
        }

        public int send_wait(ref DshS15Rsp rsp)
        {
            var r = rsp;
            if (r == null || rcp == null || DshEngine.current == null) return DshEngine.E_PARAM;
            return Snd.Wait(15, 13, body(), x => take(r, x));
        }
    }

    /// <summary>S15F17 recipe retrieve (L,2 RCPSPEC RCPSECCODE); the S15F18 data is decoded into the caller's DshRcpS15F18Rsp.</summary>
    public partial class DshS15F17Send : IDisposable
    {
        public DshS15F17Send() { DshDebug.on_new(typeof(DshS15F17Send)); }
        public void Dispose() { DshDebug.on_dispose(typeof(DshS15F17Send)); }

        static SecsItem body(string rcpid, int seccode) { return SecsItem.List(SecsItem.Ascii(rcpid), SecsItem.Number(SecsItem.U1, (byte)seccode)); }

        public int send(string rcpid, int seccode, ref DshRcpS15F18Rsp rsp, DshCallback.callback_s15f17 cb, uint upara)
        {
            var r = rsp;
            if (r == null || seccode < 0 || seccode > 255) return DshEngine.E_PARAM;
            var b = body(rcpid, seccode);
            return Snd.Async("S15F17", () => { int ei = Snd.Wait(15, 17, b, r.take); cb(ei, ref r, upara); });
        }

        public int send_wait(string rcpid, int seccode, ref DshRcpS15F18Rsp rsp)
        {
            return rsp == null || seccode < 0 || seccode > 255 ? DshEngine.E_PARAM : Snd.Wait(15, 17, body(rcpid, seccode), rsp.take);
        }
    }
}
