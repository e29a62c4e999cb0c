// Stand-in for the maker's HSMS log monitor logmon2.exe: a window that shows the address it was given.
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace logmon2
{
    static class Program
    {
        [STAThread]
        static void Main(string[] args)
        {
            if (Environment.OSVersion.Platform == PlatformID.Unix && HandOver(args))
                return;
            var form = new Form { Text = "logmon2", Width = 400, Height = 120 };
            form.Controls.Add(new Label { Text = "Log monitor stand-in: " + string.Join(" ", args), Dock = DockStyle.Fill });
            Application.Run(form);
        }

        [DllImport("libc")] static extern int chmod(string path, uint mode);

        // Mono names a process after its runtime's file, so Process.GetProcessesByName("logmon2"), with
        // which the programs see that the monitor already runs, would not find this one. So this one
        // starts the monitor under a copy of the runtime called "logmon2", kept beside this file, and ends.
        static bool HandOver(string[] args)
        {
            if (Process.GetCurrentProcess().ProcessName == "logmon2")
                return false;
            try
            {
                string self = Path.GetFullPath(typeof(Program).Assembly.Location.Replace('\\', '/'));
                string runtime = Path.Combine(Path.GetDirectoryName(self), "logmon2");
                string current = "/proc/self/exe";
                if (!File.Exists(runtime) || new FileInfo(runtime).Length != new FileInfo(current).Length)
                {
                    string tmp = runtime + "." + Process.GetCurrentProcess().Id;
                    File.Copy(current, tmp, true);
                    chmod(tmp, Convert.ToUInt32("755", 8));
                    File.Delete(runtime);
                    File.Move(tmp, runtime);
                }
                string line = string.Join(" ", new[] { self }.Concat(args).Select(a => "\"" + a + "\""));
                Process.Start(new ProcessStartInfo(runtime, line) { UseShellExecute = false });
                return true;
            }
            catch (Exception e)
            {
                Console.Error.WriteLine("logmon2: " + e.Message);
                return false;
            }
        }
    }
}
