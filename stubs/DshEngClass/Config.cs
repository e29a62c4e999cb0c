// Stand-in for the engine's configuration reader: comm.def (key = value) and equip.cnf (records split by '|').
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace DshEngClass
{
    internal sealed class VarDef
    {
        public string Kind;
        public uint Id;
        public string Name;
        public int Format;
        public byte[] Data = new byte[0];
        public byte[] Nominal, Min, Max;
        public string Units = "";
        public uint[] Members = new uint[0];

        /// <summary>Element count: list members, or value elements (A: characters).</summary>
        public int Size { get { return Format == SecsItem.L ? Members.Length : Data.Length / SecsItem.ElementSize(Format); } }
    }

    internal sealed class CeDef { public uint Id; public string Name; public bool Enabled; public List<uint> Rpids = new List<uint>(); }
    internal sealed class RpDef { public uint Id; public string Name; public List<uint> Vids = new List<uint>(); }
    internal sealed class AlDef { public uint Id; public string Name; public byte Alcd; public string Altx; public bool Enabled; public uint SetCe, ClearCe; public bool On; }

    internal sealed class EquipConfig
    {
        public readonly List<VarDef> Vars = new List<VarDef>();
        public readonly List<CeDef> Ces = new List<CeDef>();
        public readonly List<RpDef> Rps = new List<RpDef>();
        public readonly List<AlDef> Als = new List<AlDef>();
        public readonly Dictionary<string, string> Comm = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        /// <summary>A configuration path as the programs write it: '\' is read as '/', and a path that starts with
        /// '\' is taken from the nearest folder, from the working directory upward, that holds its first folder.</summary>
        public static string ResolvePath(string path)
        {
            string p = path.Replace('\\', '/');
            if (!p.StartsWith("/") || File.Exists(p)) return p;
            string rel = p.TrimStart('/');
            string first = rel.Split('/')[0];
            for (var dir = new DirectoryInfo(Directory.GetCurrentDirectory()); dir != null; dir = dir.Parent)
                if (Directory.Exists(Path.Combine(dir.FullName, first))) return Path.Combine(dir.FullName, rel);
            return p;
        }

        public string CommValue(string key, string dflt)
        {
            string v;
            return Comm.TryGetValue(key, out v) && v != "" ? v : dflt;
        }

        public static EquipConfig Load(string commDef, string equipCnf)
        {
            var cfg = new EquipConfig();
            foreach (var line in File.ReadAllLines(ResolvePath(commDef)))
            {
                var t = line.Trim();
                int eq = t.IndexOf('=');
                if (t.Length == 0 || t.StartsWith("#") || eq < 0) continue;
                cfg.Comm[t.Substring(0, eq).Trim()] = t.Substring(eq + 1).Trim();
            }
            int n = 0;
            foreach (var line in File.ReadAllLines(ResolvePath(equipCnf)))
            {
                n++;
                var t = line.Trim();
                if (t.Length == 0 || t.StartsWith("#")) continue;
                var f = t.Split('|').Select(x => x.Trim()).ToArray();
                try { cfg.AddRecord(f); }
                catch (Exception e) { throw new FormatException(equipCnf + " line " + n + ": " + e.Message, e); }
            }
            return cfg;
        }

        static List<uint> Ids(string s)
        {
            return s.Split(new[] { ' ', ',' }, StringSplitOptions.RemoveEmptyEntries).Select(uint.Parse).ToList();
        }

        static string Field(string[] f, int i) { return i < f.Length ? f[i] : ""; }

        void AddRecord(string[] f)
        {
            switch (f[0].ToUpperInvariant())
            {
                case "EC": case "SV": case "DV": case "V":
                    int fmt = SecsItem.FormatCode(Field(f, 3));
                    if (fmt < 0) throw new FormatException("unknown format " + Field(f, 3));
                    Func<string, byte[]> one = s => s == "" ? null : SecsItem.ValueBytes(fmt, s);
                    Vars.Add(new VarDef
                    {
                        Kind = f[0].ToUpperInvariant(), Id = uint.Parse(f[1]), Name = f[2], Format = fmt,
                        Data = fmt == SecsItem.L ? new byte[0] : SecsItem.ValueBytes(fmt, Field(f, 4)),
                        Nominal = one(Field(f, 5)), Min = fmt == SecsItem.A ? null : one(Field(f, 6)),
                        Max = fmt == SecsItem.A ? null : one(Field(f, 7)), Units = Field(f, 8),
                        Members = Ids(Field(f, 9)).ToArray(),
                    });
                    break;
                case "CE":
                    Ces.Add(new CeDef { Id = uint.Parse(f[1]), Name = f[2], Enabled = Field(f, 3) != "0", Rpids = Ids(Field(f, 4)) });
                    break;
                case "RP":
                    Rps.Add(new RpDef { Id = uint.Parse(f[1]), Name = f[2], Vids = Ids(Field(f, 3)) });
                    break;
                case "AL":
                    Als.Add(new AlDef
                    {
                        Id = uint.Parse(f[1]), Name = f[2], Alcd = byte.Parse(Field(f, 3) == "" ? "0" : f[3]), Altx = Field(f, 4),
                        Enabled = Field(f, 5) != "0",
                        SetCe = Field(f, 6) == "" ? uint.MaxValue : uint.Parse(f[6]),
                        ClearCe = Field(f, 7) == "" ? uint.MaxValue : uint.Parse(f[7]),
                    });
                    break;
                default:
                    throw new FormatException("unknown record " + f[0]);
            }
        }
    }
}
