// Stand-in for the vendor's GEM engine: configuration, HSMS port, communication state, message routing.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Threading;

namespace DshEngClass
{
    [StructLayout(LayoutKind.Sequential)]
    public struct DSHMSG
    {
        public int stream;
        public int function;
        public int wbit;
        public int length;
        public IntPtr buffer;
    }

    public partial class DshCallback
    {
        public delegate void DshMsgPollEventHandler(uint trid, ref DSHMSG msg);
        public delegate int callback_enable(int end_status, uint upara);
        public delegate int callback_disable(int end_status, uint upara);
        public delegate int callback_s5f1(int end_status, uint alid, uint upara);
        public delegate int callback_s6f11(int end_status, uint ceid, uint upara);
    }

    public partial class DshEngine
    {
        public const int EC_OK = 0;
        public const int EC_COMPLETE = 0;
        /// <summary>end_status of an enable that a cancel or disable ended before communication was established.</summary>
        internal const int EC_CANCELED = 1;
        public const int HSMS_SEL_SELECTED = 0;
        public const int HSMS_SEL_NOT_SELECTED = 1;

        /// <summary>Error results of the send and set calls.</summary>
        internal const int E_PARAM = -1, E_NOT_SELECTED = -2, E_NOT_COMMUNICATING = -3, E_T3_TIMEOUT = -4, E_DISABLED = -5;

        /// <summary>false: the application frees each received message with DshLib.DshFreeMessage.</summary>
        public static bool msg_free_mode = false;

        public enum FMT_INDEX { ALID, RPID, CEID, VID, ECID, SVID, DVID, DATAID }

        internal static DshEngine current;
        /// <summary>1: a host S1F1 goes to the poll handler instead of the engine's own S1F2.</summary>
        internal static int s1f1_option;

        internal static void set_s1f1_option(int flag) { s1f1_option = flag; }

        internal readonly EquipConfig cfg;
        internal readonly object sync = new object();
        internal readonly Dictionary<uint, VarDef> vars = new Dictionary<uint, VarDef>();
        internal readonly int[] id_format = Enumerable.Repeat(SecsItem.U4, 8).ToArray();
        internal readonly Dictionary<string, string> pp_store = new Dictionary<string, string>();
        readonly uint[] rsv_ceid = Enumerable.Repeat(uint.MaxValue, 16).ToArray();
        readonly uint[] rsv_ecid = Enumerable.Repeat(uint.MaxValue, 16).ToArray();
        readonly uint[] rsv_svid = Enumerable.Repeat(uint.MaxValue, 16).ToArray();
        readonly HashSet<int> pri_msgs = new HashSet<int>();
        readonly Dictionary<uint, HsmsMessage> transactions = new Dictionary<uint, HsmsMessage>();
        static readonly HashSet<IntPtr> owned_buffers = new HashSet<IntPtr>();
        HsmsConnection hsms;
        DshCallback.DshMsgPollEventHandler poll_handler;
        uint next_trid;
        int next_dataid;

        /// <summary>Communication state: 0 disabled, 1 enabled and waiting for S1F14, 2 communicating.</summary>
        int comm_state;
        int comm_generation;

        public DshEngine(string commDef, string equipCnf)
        {
            cfg = EquipConfig.Load(commDef, equipCnf);
            foreach (var v in cfg.Vars) vars[v.Id] = v;
            current = this;
        }

        public int start(int mode)
        {
            try
            {
                hsms = new HsmsConnection(!string.Equals(cfg.CommValue("connect_mode", "PASSIVE"), "ACTIVE", StringComparison.OrdinalIgnoreCase),
                                          cfg.CommValue("ip", "127.0.0.1"), int.Parse(cfg.CommValue("port", "5000")),
                                          ushort.Parse(cfg.CommValue("device_id", "0")));
                hsms.T3 = int.Parse(cfg.CommValue("t3", "45"));
                hsms.T5 = int.Parse(cfg.CommValue("t5", "10"));
                hsms.PrimaryReceived += on_primary;
                hsms.Start();
                debug_hook();
                write_backups();
                return 0;
            }
            catch (Exception)
            {
                hsms = null;
                return -1;
            }
        }

        public void stop()
        {
            lock (sync) { comm_state = 0; comm_generation++; }
            if (hsms != null) hsms.Stop();
            poll_handler = null;
        }

        public int HSMS_selection_state { get { return hsms != null && hsms.Selected ? HSMS_SEL_SELECTED : HSMS_SEL_NOT_SELECTED; } }

        public void start_poll(DshCallback.DshMsgPollEventHandler h) { poll_handler = h; }

        /// <summary>Registers a host primary that is handed to the poll handler.</summary>
        public int set_pri_msg(int stream, int function)
        {
            if (stream < 1 || stream > 127 || function < 1 || function > 255 || function % 2 == 0) return E_PARAM;
            lock (sync) pri_msgs.Add(stream << 8 | function);
            return 0;
        }

        public int set_reserved_ceid(int slot, int id) { return set_reserved(rsv_ceid, slot, (uint)id, cfg.Ces.Any(c => c.Id == (uint)id)); }
        public int set_reserved_ecid(int slot, int id) { return set_reserved(rsv_ecid, slot, (uint)id, is_kind((uint)id, "EC")); }
        public int set_reserved_svid(int slot, int id) { return set_reserved(rsv_svid, slot, (uint)id, is_kind((uint)id, "SV")); }

        static int set_reserved(uint[] table, int slot, uint id, bool known)
        {
            if (slot < 0 || slot >= table.Length || !known) return E_PARAM;
            table[slot] = id;
            return 0;
        }

        bool is_kind(uint id, string kind) { VarDef v; return vars.TryGetValue(id, out v) && v.Kind == kind; }

        public void set_data_format(int index, int format) { if (index >= 0 && index < id_format.Length && SecsItem.IsFormat(format)) id_format[index] = format; }
        public int get_data_format(int index) { return id_format[index]; }

        // ---- communication state (E30) ----

        public int enable(DshCallback.callback_enable cb, uint upara)
        {
            int gen;
            lock (sync)
            {
                if (comm_state != 0) return E_PARAM;
                comm_state = 1;
                gen = ++comm_generation;
            }
            set_comm_sv();
            new Thread(() => enable_loop(cb, upara, gen)) { IsBackground = true, Name = "enable" }.Start();
            return 0;
        }

        void enable_loop(DshCallback.callback_enable cb, uint upara, int gen)
        {
            while (true)
            {
                lock (sync)
                {
                    if (gen != comm_generation) break;
                    if (comm_state == 2) { cb(EC_COMPLETE, upara); return; }
                }
                var h = hsms;
                if (h != null && h.Selected)
                {
                    HsmsMessage r = null;
                    try { r = h.Send(1, 13, true, SecsItem.List(SecsItem.Ascii(reserved_text(rsv_ecid[0])), SecsItem.Ascii(reserved_text(rsv_ecid[1])))); }
                    catch (IOException) { }
                    if (r != null && r.Function == 14 && commack(r) == 0 && set_communicating(gen)) { cb(EC_COMPLETE, upara); return; }
                    Thread.Sleep(2000);
                }
                else Thread.Sleep(200);
            }
            cb(EC_CANCELED, upara);
        }

        static int commack(HsmsMessage r)
        {
            try { return (int)r.Item[0].ToLong(); } catch (Exception) { return -1; }
        }

        bool set_communicating(int gen)
        {
            lock (sync)
            {
                if (gen != comm_generation || comm_state != 1) return false;
                comm_state = 2;
            }
            set_comm_sv();
            if (rsv_ceid[0] != uint.MaxValue)
                new Thread(() => { HsmsMessage r; send_primary(6, 11, event_report(rsv_ceid[0]), out r); }) { IsBackground = true }.Start();
            return true;
        }

        public void cancel()
        {
            lock (sync)
            {
                if (comm_state != 1) return;
                comm_state = 0;
                comm_generation++;
            }
            set_comm_sv();
        }

        public int disable(int wait, DshCallback.callback_disable cb, uint upara)
        {
            lock (sync) { comm_state = 0; comm_generation++; }
            set_comm_sv();
            new Thread(() => cb(EC_COMPLETE, upara)) { IsBackground = true, Name = "disable" }.Start();
            return EC_OK;
        }

        void set_comm_sv()
        {
            VarDef v;
            lock (sync)
                if (rsv_svid[1] != uint.MaxValue && vars.TryGetValue(rsv_svid[1], out v) && v.Format != SecsItem.L && v.Format != SecsItem.A)
                    v.Data = SecsItem.ValueBytes(v.Format, comm_state.ToString());
        }

        string reserved_text(uint id)
        {
            VarDef v;
            lock (sync) return vars.TryGetValue(id, out v) ? SecsItem.ValuesText(v.Format, v.Data, v.Size) : "";
        }

        // ---- variables ----

        /// <summary>The variable of an id, with the reserved clock brought up to date; null when unknown.</summary>
        internal VarDef get_var(uint id)
        {
            VarDef v;
            lock (sync)
            {
                if (!vars.TryGetValue(id, out v)) return null;
                if (id == rsv_svid[0] && v.Format == SecsItem.A) v.Data = SecsItem.ValueBytes(SecsItem.A, DateTime.Now.ToString("yyyyMMddHHmmssff"));
                return v;
            }
        }

        /// <summary>The current value of a variable as a SECS-II item (a list variable holds its members' items).</summary>
        internal SecsItem var_item(uint id)
        {
            var v = get_var(id);
            if (v == null) return SecsItem.List();
            if (v.Format == SecsItem.L) return SecsItem.List(v.Members.Select(var_item));
            lock (sync) return SecsItem.Raw(v.Format, (byte[])v.Data.Clone());
        }

        internal SecsItem id_item(FMT_INDEX kind, uint id) { return SecsItem.Number(id_format[(int)kind], id); }

        /// <summary>S6F11 body: DATAID, CEID and the linked reports with the current values of their variables.</summary>
        internal SecsItem event_report(uint ceid)
        {
            var ce = cfg.Ces.First(c => c.Id == ceid);
            var reports = ce.Rpids.Select(rpid =>
            {
                var rp = cfg.Rps.FirstOrDefault(r => r.Id == rpid);
                var values = rp == null ? new List<SecsItem>() : rp.Vids.Select(var_item).ToList();
                return SecsItem.List(id_item(FMT_INDEX.RPID, rpid), SecsItem.List(values));
            });
            return SecsItem.List(id_item(FMT_INDEX.DATAID, (uint)Interlocked.Increment(ref next_dataid)), id_item(FMT_INDEX.CEID, ceid), SecsItem.List(reports));
        }

        // ---- messages ----

        /// <summary>Sends an equipment primary with the W-bit and waits for the reply (T3).</summary>
        internal int send_primary(int s, int f, SecsItem body, out HsmsMessage reply)
        {
            reply = null;
            int ei = sendable();
            if (ei < 0) return ei;
            try { reply = hsms.Send(s, f, true, body); }
            catch (IOException) { return E_NOT_SELECTED; }
            return reply == null || reply.Function == 0 ? E_T3_TIMEOUT : 0;
        }

        /// <summary>0 when an equipment primary can go out: selected and communicating.</summary>
        internal int sendable()
        {
            var h = hsms;
            if (h == null || !h.Selected) return E_NOT_SELECTED;
            return comm_state == 2 ? 0 : E_NOT_COMMUNICATING;
        }

        /// <summary>Sends the reply of a transaction handed to the poll handler.</summary>
        internal int reply(uint trid, int function, SecsItem body)
        {
            HsmsMessage m;
            lock (sync)
            {
                if (!transactions.TryGetValue(trid, out m)) return E_PARAM;
                transactions.Remove(trid);
            }
            try { hsms.Reply(m.SystemBytes, m.Stream, function, body == null ? null : body.Encode()); }
            catch (IOException) { return E_NOT_SELECTED; }
            return 0;
        }

        void on_primary(HsmsMessage m)
        {
            int key = m.Stream << 8 | m.Function;
            if (key == (1 << 8 | 13))
            {
                int ack;
                lock (sync) { ack = comm_state == 0 ? 1 : 0; }
                hsms.Reply(m.SystemBytes, 1, 14, SecsItem.List(SecsItem.Binary((byte)ack),
                    SecsItem.List(SecsItem.Ascii(reserved_text(rsv_ecid[0])), SecsItem.Ascii(reserved_text(rsv_ecid[1])))).Encode());
                if (ack == 0) set_communicating(comm_generation);
                return;
            }
            bool to_poll;
            lock (sync) to_poll = poll_handler != null && (pri_msgs.Contains(key) || (key == (1 << 8 | 1) && s1f1_option != 0));
            if (key == (1 << 8 | 1) && !to_poll)
            {
                hsms.Reply(m.SystemBytes, 1, 2, SecsItem.List(SecsItem.Ascii(reserved_text(rsv_ecid[0])), SecsItem.Ascii(reserved_text(rsv_ecid[1]))).Encode());
                return;
            }
            if (!to_poll)
            {
                if (m.WBit) hsms.Reply(m.SystemBytes, m.Stream, 0, null);
                return;
            }
            uint trid;
            lock (sync)
            {
                trid = ++next_trid;
                if (m.WBit) transactions[trid] = m;
            }
            var msg = new DSHMSG { stream = m.Stream, function = m.Function, wbit = m.WBit ? 1 : 0, length = m.Body.Length };
            if (m.Body.Length > 0)
            {
                msg.buffer = Marshal.AllocCoTaskMem(m.Body.Length);
                Marshal.Copy(m.Body, 0, msg.buffer, m.Body.Length);
                lock (owned_buffers) owned_buffers.Add(msg.buffer);
            }
            poll_handler(trid, ref msg);
            if (msg_free_mode) DshLib.DshFreeMessage(ref msg);
        }

        /// <summary>Frees a received message buffer if the engine allocated it, and zeroes the field.</summary>
        internal static void free_message(ref DSHMSG m)
        {
            lock (owned_buffers)
            {
                if (m.buffer == IntPtr.Zero || !owned_buffers.Remove(m.buffer)) return;
            }
            Marshal.FreeCoTaskMem(m.buffer);
            m.buffer = IntPtr.Zero;
        }

        /// <summary>The body of a received message, decoded; null when it is empty or malformed.</summary>
        internal static SecsItem body_of(ref DSHMSG m)
        {
            if (m.buffer == IntPtr.Zero || m.length <= 0) return null;
            var b = new byte[m.length];
            Marshal.Copy(m.buffer, b, 0, m.length);
            try { return SecsItem.Decode(b); } catch (FormatException) { return null; }
        }
    }
}
