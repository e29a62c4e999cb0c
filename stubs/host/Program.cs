// Factory host stand-in: host.exe [ip] [port]; reads SML lines, "reply SxFy <body>" and "quit" from stdin.
using System;
using System.Collections.Generic;
using System.IO;
using System.Threading;

namespace Host
{
    static class Program
    {
        static int Main(string[] args)
        {
            Console.SetOut(new StreamWriter(Console.OpenStandardOutput()) { AutoFlush = true });
            var comm = ReadCommDef();
            string ip = args.Length > 0 ? args[0] : Value(comm, "ip", "127.0.0.1");
            int port = int.Parse(args.Length > 1 ? args[1] : Value(comm, "port", "5000"));
            ushort dev = ushort.Parse(Value(comm, "device_id", Value(comm, "deviceid", Value(comm, "device", "0"))));
            Console.WriteLine("-- host connecting to " + ip + ":" + port + " device " + dev);

            var host = new Host(ip, port, dev);
            Console.CancelKeyPress += (s, e) => { host.Stop(); };
            host.Start();
            string line;
            while ((line = Console.In.ReadLine()) != null)
            {
                line = line.Trim();
                if (line.Length == 0 || line.StartsWith("#")) continue;
                if (line == "quit" || line == "exit") { host.Stop(); return 0; }
                try
                {
                    if (line.StartsWith("reply ", StringComparison.OrdinalIgnoreCase))
                    {
                        var rest = line.Substring(6).Trim();
                        int sp = rest.IndexOf(' ');
                        host.SetReply(sp < 0 ? rest : rest.Substring(0, sp), sp < 0 ? "" : rest.Substring(sp + 1));
                        Console.WriteLine("-- reply set for " + (sp < 0 ? rest : rest.Substring(0, sp)));
                        continue;
                    }
                    if (!host.WaitSelected(60000)) { Console.WriteLine("-- not selected, not sent: " + line); continue; }
                    host.Send(line);   // the reply is printed as it arrives
                }
                catch (Exception e) { Console.WriteLine("-- error: " + e.Message); }
            }
            Thread.Sleep(Timeout.Infinite);   // end of stdin: keep answering the equipment until killed
            return 0;
        }

        static string Value(Dictionary<string, string> d, string key, string dflt)
        {
            string v;
            return d.TryGetValue(key, out v) && v != "" ? v : dflt;
        }

        /// <summary>The equipment's comm.def: DshEng4/cnf/comm.def in the nearest folder upward, else cnf/comm.def
        /// or ../cnf/comm.def from here or from this program's folder (DshEng4/bin).</summary>
        static Dictionary<string, string> ReadCommDef()
        {
            var d = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            string path = null;
            for (var dir = new DirectoryInfo(Directory.GetCurrentDirectory()); dir != null && path == null; dir = dir.Parent)
                if (File.Exists(Path.Combine(dir.FullName, "DshEng4/cnf/comm.def"))) path = Path.Combine(dir.FullName, "DshEng4/cnf/comm.def");
            foreach (var baseDir in new[] { Directory.GetCurrentDirectory(), AppDomain.CurrentDomain.BaseDirectory })
                foreach (var rel in new[] { "cnf/comm.def", "../cnf/comm.def" })
                    if (path == null && File.Exists(Path.Combine(baseDir, rel))) path = Path.GetFullPath(Path.Combine(baseDir, rel));
            if (path == null) { Console.WriteLine("-- no comm.def found, using defaults"); return d; }
            foreach (var raw in File.ReadAllLines(path))
            {
                var t = raw.Trim();
                int eq = t.IndexOf('=');
                if (t.Length == 0 || t.StartsWith("#") || eq < 0) continue;
                d[t.Substring(0, eq).Trim()] = t.Substring(eq + 1).Trim();
            }
            Console.WriteLine("-- comm.def: " + path);
            return d;
        }
    }
}
