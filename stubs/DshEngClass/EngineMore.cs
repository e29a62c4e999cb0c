// Stand-in for the vendor's GEM engine (part: object stores, backups, direct replies, callbacks, engine memory).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text;

namespace DshEngClass
{
    public partial class DshCallback
    {
        public delegate int callback_s7f23(int end_status, ref int ackc7, uint upara);
        public delegate int callback_s7f25(int end_status, ref DshFPP info, uint upara);
        public delegate int callback_s15f3(int end_status, ref DshS15Rsp errinfo, uint upara);
        public delegate int callback_s15f5(int end_status, ref DshS15Rsp errinfo, uint upara);
        public delegate int callback_s15f7(int end_status, ref DshS15Rsp errinfo, uint upara);
        public delegate int callback_s15f9(int end_status, ref DshS15Rsp errinfo, uint upara);
        public delegate int callback_s15f13(int end_status, ref DshS15Rsp errinfo, uint upara);
        public delegate int callback_s15f17(int end_status, ref DshRcpS15F18Rsp errinfo, uint upara);
        /// <summary>A limit transition: value is the new value as ANSI text; direction 0 upward, 1 downward.</summary>
        public delegate void DshLimitEventHandle(uint vid, IntPtr value, int direction);
    }

    /// <summary>Engine-owned unmanaged copies of values (freed by their owners on Dispose or finalization).</summary>
    internal static class Native
    {
        /// <summary>An item's value: A as NUL-terminated text, L as its member count (Int32), others as their elements.</summary>
        public static IntPtr Copy(SecsItem it)
        {
            if (it == null) return IntPtr.Zero;
            return Copy(it.Format == SecsItem.L ? BitConverter.GetBytes(it.Count) : it.Data);
        }

        public static IntPtr Copy(byte[] d)
        {
            var p = Marshal.AllocHGlobal(d.Length + 2);
            Marshal.Copy(d, 0, p, d.Length);
            Marshal.WriteInt16(p, d.Length, 0);
            return p;
        }

        public static void Free(ref IntPtr p)
        {
            if (p != IntPtr.Zero) Marshal.FreeHGlobal(p);
            p = IntPtr.Zero;
        }

        /// <summary>count elements of a format from caller memory (A: the NUL-terminated text).</summary>
        public static byte[] Read(IntPtr p, int format, int count)
        {
            if (p == IntPtr.Zero) return new byte[0];
            if (format == SecsItem.A) return SecsItem.ValueBytes(SecsItem.A, Marshal.PtrToStringAnsi(p));
            var b = new byte[Math.Max(count, 0) * SecsItem.ElementSize(format)];
            Marshal.Copy(p, b, 0, b.Length);
            return b;
        }

        public static string Hex(byte[] b) { return BitConverter.ToString(b).Replace("-", ""); }

        public static byte[] Unhex(string s)
        {
            if (s.Length % 2 != 0) throw new FormatException("odd hex length");
            var b = new byte[s.Length / 2];
            for (int i = 0; i < b.Length; i++) b[i] = byte.Parse(s.Substring(2 * i, 2), NumberStyles.HexNumber, CultureInfo.InvariantCulture);
            return b;
        }
    }

    public partial class DshEngine
    {
        internal const int E_NOT_FOUND = -6, E_EXISTS = -7, E_BACKUP = -8;

        /// <summary>Serial number text: comm.def serial_no, else the stand-in's assembly name and version.</summary>
        public static string SN
        {
            get
            {
                var an = typeof(DshEngine).Assembly.GetName();
                string dflt = an.Name + " " + an.Version;
                return current == null ? dflt : current.cfg.CommValue("serial_no", dflt);
            }
        }

        /// <summary>Sends the caller's SECS-II body (msg.length bytes at msg.buffer) as the reply of trid with
        /// msg.function; the bytes are copied before this returns.</summary>
        public static int send_response(uint trid, ref DSHMSG msg)
        {
            var eng = current;
            if (eng == null || msg.length < 0 || (msg.length > 0 && msg.buffer == IntPtr.Zero)) return E_PARAM;
            var b = new byte[msg.length];
            if (b.Length > 0) Marshal.Copy(msg.buffer, b, 0, b.Length);
            HSMS.end_put(msg.buffer);
            SecsItem body;
            try { body = SecsItem.Decode(b); } catch (FormatException) { return E_PARAM; }
            return eng.reply(trid, msg.function, body);
        }

        // ---- object stores: records by kind and id, each an encoded SECS-II item ----

        internal sealed class ObjRec { public string Name; public byte[] Data; }
        internal readonly Dictionary<string, SortedDictionary<string, ObjRec>> objects = new Dictionary<string, SortedDictionary<string, ObjRec>>();

        SortedDictionary<string, ObjRec> store(string kind)
        {
            SortedDictionary<string, ObjRec> s;
            if (!objects.TryGetValue(kind, out s)) objects[kind] = s = new SortedDictionary<string, ObjRec>(StringComparer.Ordinal);
            return s;
        }

        /// <summary>Stores a record; with only_new, fails with E_EXISTS when the id is taken.</summary>
        internal static int obj_put(string kind, string id, string name, SecsItem item, bool only_new = false)
        {
            var eng = current;
            if (eng == null || string.IsNullOrEmpty(id)) return E_PARAM;
            lock (eng.sync)
            {
                var s = eng.store(kind);
                if (only_new && s.ContainsKey(id)) return E_EXISTS;
                s[id] = new ObjRec { Name = name ?? id, Data = item.Encode() };
            }
            eng.write_backup(kind);
            return 0;
        }

        internal static SecsItem obj_get(string kind, string id)
        {
            var eng = current;
            if (eng == null || id == null) return null;
            ObjRec r;
            lock (eng.sync) if (!eng.store(kind).TryGetValue(id, out r)) return null;
            return SecsItem.Decode(r.Data);
        }

        internal static int obj_delete(string kind, string id)
        {
            var eng = current;
            if (eng == null || id == null) return E_PARAM;
            lock (eng.sync) if (!eng.store(kind).Remove(id)) return E_NOT_FOUND;
            eng.write_backup(kind);
            return 0;
        }

        internal static int obj_rename(string kind, string id, string new_id, Func<SecsItem, SecsItem> rewrite)
        {
            var eng = current;
            if (eng == null || string.IsNullOrEmpty(new_id)) return E_PARAM;
            lock (eng.sync)
            {
                var s = eng.store(kind);
                ObjRec r;
                if (!s.TryGetValue(id ?? "", out r)) return E_NOT_FOUND;
                if (s.ContainsKey(new_id)) return E_EXISTS;
                s.Remove(id);
                s[new_id] = new ObjRec { Name = r.Name == id ? new_id : r.Name, Data = rewrite(SecsItem.Decode(r.Data)).Encode() };
            }
            eng.write_backup(kind);
            return 0;
        }

        /// <summary>Fills ids and names of a kind, at most max (and the arrays' length); returns how many.</summary>
        internal static int obj_list(string kind, string[] ids, string[] names, int max)
        {
            var eng = current;
            if (eng == null) return 0;
            int n = 0;
            lock (eng.sync)
                foreach (var kv in eng.store(kind))
                {
                    if (n >= max || (ids != null && n >= ids.Length) || (names != null && n >= names.Length)) break;
                    if (ids != null) ids[n] = kv.Key;
                    if (names != null) names[n] = kv.Value.Name;
                    n++;
                }
            return n;
        }

        internal static List<string> obj_ids(string kind)
        {
            var eng = current;
            if (eng == null) return new List<string>();
            lock (eng.sync) return eng.store(kind).Keys.ToList();
        }

        // ---- backups: <backup folder>/<KIND>.bak, a header and one record per line (id|name|hex of SECS-II) ----

        static readonly object backup_lock = new object();
        const string BACKUP_MAGIC = "ENGINE BACKUP";

        /// <summary>The backup folder of comm.def key backup, resolved like the configuration paths; null when unset.</summary>
        internal string backup_dir()
        {
            string b = cfg.CommValue("backup", "");
            return b == "" ? null : EquipConfig.ResolvePath(b);
        }

        /// <summary>Writes every kind's backup file.</summary>
        internal void write_backups()
        {
            List<string> kinds;
            lock (sync) kinds = objects.Keys.ToList();
            foreach (var k in new[] { "EC", "SV", "DV", "RP", "CE", "PP" }.Concat(kinds)) write_backup(k);
        }

        /// <summary>Writes one kind's backup file with the next generation number; IO errors leave the old file.</summary>
        internal void write_backup(string kind)
        {
            string dir = backup_dir();
            if (dir == null) return;
            var recs = new List<string>();
            lock (sync)
            {
                switch (kind)
                {
                    case "EC": case "SV": case "DV":
                        foreach (var v in cfg.Vars.Where(x => x.Kind == kind))
                            recs.Add(record(v.Id.ToString(), v.Name, v.Format == SecsItem.L
                                ? SecsItem.List(v.Members.Select(m => SecsItem.Number(SecsItem.U4, m))) : SecsItem.Raw(v.Format, v.Data)));
                        break;
                    case "RP":
                        foreach (var r in cfg.Rps) recs.Add(record(r.Id.ToString(), r.Name, SecsItem.List(r.Vids.Select(x => SecsItem.Number(SecsItem.U4, x)))));
                        break;
                    case "CE":
                        foreach (var c in cfg.Ces)
                            recs.Add(record(c.Id.ToString(), c.Name, SecsItem.List(SecsItem.Raw(SecsItem.BOOLEAN, new[] { (byte)(c.Enabled ? 1 : 0) }),
                                SecsItem.List(c.Rpids.Select(x => SecsItem.Number(SecsItem.U4, x))))));
                        break;
                    case "PP":
                        foreach (var kv in pp_store.OrderBy(x => x.Key, StringComparer.Ordinal)) recs.Add(record(kv.Key, kv.Key, SecsItem.Ascii(kv.Value)));
                        break;
                    default:
                        foreach (var kv in store(kind)) recs.Add(kv.Key.Replace("|", " ") + "|" + kv.Value.Name.Replace("|", " ") + "|" + Native.Hex(kv.Value.Data));
                        break;
                }
            }
            lock (backup_lock)
            {
                try
                {
                    Directory.CreateDirectory(dir);
                    string path = Path.Combine(dir, kind + ".bak");
                    int gen = 1;
                    if (File.Exists(path))
                        foreach (var l in File.ReadLines(path).Take(4))
                            if (l.StartsWith("generation ")) { int g; if (int.TryParse(l.Substring(11), out g)) gen = g + 1; }
                    var sb = new StringBuilder();
                    sb.Append(BACKUP_MAGIC + " " + kind + "\n");
                    sb.Append("generation " + gen + "\n");
                    sb.Append("time_stamp " + DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss", CultureInfo.InvariantCulture) + "\n");
                    sb.Append("records " + recs.Count + "\n");
                    foreach (var r in recs) sb.Append(r + "\n");
                    File.WriteAllText(path + ".tmp", sb.ToString());
                    if (File.Exists(path)) File.Delete(path);
                    File.Move(path + ".tmp", path);
                }
                catch (IOException) { }
                catch (UnauthorizedAccessException) { }
            }
        }

        static string record(string id, string name, SecsItem item) { return id + "|" + (name ?? "").Replace("|", " ") + "|" + Native.Hex(item.Encode()); }

        /// <summary>After a check_backup_*: records in the checked file (0 when there was none), its path, time stamp and generation.</summary>
        public static int rec_count;
        public static string file_name = "";
        public static string time_stamp = "";
        public static int generation;

        /// <summary>Reads a backup file back: 0 valid (or no file: rec_count 0), E_BACKUP when it is damaged.</summary>
        static int check_backup(string dir, string kind)
        {
            rec_count = 0; file_name = ""; time_stamp = ""; generation = 0;
            string path = Path.Combine((dir ?? "").Replace('\\', '/'), kind + ".bak");
            if (!File.Exists(path)) return 0;
            file_name = path;
            try
            {
                var lines = File.ReadAllLines(path);
                if (lines.Length < 4 || lines[0] != BACKUP_MAGIC + " " + kind || !lines[1].StartsWith("generation ")
                    || !lines[2].StartsWith("time_stamp ") || !lines[3].StartsWith("records ")) return E_BACKUP;
                generation = int.Parse(lines[1].Substring(11), CultureInfo.InvariantCulture);
                time_stamp = lines[2].Substring(11);
                int n = int.Parse(lines[3].Substring(8), CultureInfo.InvariantCulture);
                var recs = lines.Skip(4).Where(l => l.Length > 0).ToList();
                foreach (var r in recs)
                {
                    var f = r.Split('|');
                    if (f.Length != 3 || f[0] == "") return E_BACKUP;
                    SecsItem.Decode(Native.Unhex(f[2]));
                    rec_count++;
                }
                return rec_count == n ? 0 : E_BACKUP;
            }
            catch (Exception e) when (e is FormatException || e is OverflowException || e is IOException)
            {
                return E_BACKUP;
            }
        }

        public static int check_backup_EC(string dir) { return check_backup(dir, "EC"); }
        public static int check_backup_SV(string dir) { return check_backup(dir, "SV"); }
        public static int check_backup_DV(string dir) { return check_backup(dir, "DV"); }
        public static int check_backup_RP(string dir) { return check_backup(dir, "RP"); }
        public static int check_backup_CE(string dir) { return check_backup(dir, "CE"); }
        public static int check_backup_PP(string dir) { return check_backup(dir, "PP"); }
        public static int check_backup_RCP(string dir) { return check_backup(dir, "RCP"); }
        public static int check_backup_CAR(string dir) { return check_backup(dir, "CAR"); }
        public static int check_backup_SUBST(string dir) { return check_backup(dir, "SUBST"); }
        public static int check_backup_PRJ(string dir) { return check_backup(dir, "PRJ"); }
        public static int check_backup_CJ(string dir) { return check_backup(dir, "CJ"); }

        /// <summary>Checks every backup file; on the first damaged one returns its error and puts its path in fail_path.</summary>
        public static int check_backup_all(string dir, ref string fail_path)
        {
            foreach (var k in new[] { "EC", "SV", "DV", "RP", "CE", "PP", "RCP", "CAR", "SUBST", "PRJ", "CJ" })
            {
                int ei = check_backup(dir, k);
                if (ei < 0) { fail_path = file_name; return ei; }
            }
            return 0;
        }
    }
}
