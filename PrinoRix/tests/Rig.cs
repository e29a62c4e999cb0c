using System;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Text.RegularExpressions;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace PrinoRix.Tests
{
    /// <summary>
    /// The program's main window started from DshEng4/bin as the README starts it, with the host stand-in
    /// connected to it. Engine callbacks reach the windows on this thread, so every wait pumps their messages.
    /// </summary>
    sealed class Rig : IDisposable
    {
        public readonly formMain Form;
        public readonly Host.Host Host;
        public readonly StringWriter HostLog = new StringWriter();

        public Rig(bool startEngine = true, int dataFormat = 0)
        {
            Directory.SetCurrentDirectory(AppDomain.CurrentDomain.BaseDirectory);
            Form = new formMain();
            Form.Show();
            Host = new Host.Host("127.0.0.1", CommPort());
            Host.Out = TextWriter.Synchronized(HostLog);
            if (!startEngine) return;
            Combo("cbDataFormat").SelectedIndex = dataFormat;
            Click("btnStart");
            Host.Start();
            WaitUntil(() => Ctl("lampComm").BackColor == Color.Lime, "communication established");
        }

        static int CommPort()
        {
            foreach (var line in File.ReadAllLines(Path.Combine("..", "cnf", "comm.def")))
            {
                var kv = line.Split('=');
                if (kv.Length == 2 && kv[0].Trim() == "port") return int.Parse(kv[1].Trim());
            }
            return 5000;
        }

        /// <summary>The main window's log, each line's own line feed and the box's CR LF read as one line break.</summary>
        public string Log { get { return Regex.Replace(Ctl("txtLog").Text.Replace("\r", ""), "\n+", "\n"); } }

        public static T Field<T>(object owner, string name) where T : class
        {
            for (var t = owner.GetType(); t != null; t = t.BaseType)
            {
                var f = t.GetField(name, BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance);
                if (f != null) return (T)f.GetValue(owner);
            }
            throw new MissingFieldException(owner.GetType().Name, name);
        }

        public Control Ctl(string name) { return Field<Control>(Form, name); }
        public ComboBox Combo(string name) { return (ComboBox)Ctl(name); }
        public void Click(string name) { ((Button)Ctl(name)).PerformClick(); }

        /// <summary>Pumps the windows' messages until the condition holds; fails after the timeout.</summary>
        public void WaitUntil(Func<bool> condition, string what, int ms = 15000)
        {
            var deadline = DateTime.Now.AddMilliseconds(ms);
            while (!condition())
            {
                if (DateTime.Now > deadline) Assert.Fail("timed out waiting for " + what + "\n" + Log + "\n" + HostLog);
                Application.DoEvents();
                Thread.Sleep(10);
            }
        }

        public void WaitLog(string text, int ms = 15000) { WaitUntil(() => Log.Contains(text), "log line '" + text + "'", ms); }

        /// <summary>Runs a private handler of a window as its event would.</summary>
        public static void Raise(object owner, string handler)
        {
            owner.GetType().GetMethod(handler, BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Public)
                 .Invoke(owner, new object[] { owner, EventArgs.Empty });
        }

        /// <summary>A host primary sent off this thread while the windows keep handling their messages.</summary>
        public string HostSend(string sml)
        {
            var t = Task.Run(() => Host.Send(sml));
            WaitUntil(() => t.IsCompleted, sml, 60000);
            return t.Result;
        }

        public string HostWaitFor(string name)
        {
            var t = Task.Run(() => Host.WaitFor(name, 15000));
            WaitUntil(() => t.IsCompleted, name);
            Assert.NotNull(t.Result);
            return t.Result;
        }

        public void Dispose()
        {
            Host.Stop();
            Form.Close();
            Form.Dispose();
        }
    }
}
