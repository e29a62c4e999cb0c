// Stand-in for the browser and spreadsheet programs that the grid library opens its HTML and CSV
// exports with: a window that shows the path and the text of the file it was started with.
using System;
using System.IO;
using System.Text;
using System.Windows.Forms;

namespace fileview
{
    static class Program
    {
        [STAThread]
        static void Main(string[] args)
        {
            string path = args.Length > 0 ? args[0] : "";
            string text;
            // The grid library writes its exports in Shift_JIS.
            try { text = File.ReadAllText(path, Encoding.GetEncoding("Shift_JIS")); }
            catch (Exception e) { text = e.Message; }
            var form = new Form { Text = "fileview: " + path, Width = 800, Height = 500 };
            var box = new TextBox { Text = text.Replace("\r\n", "\n").Replace("\n", "\r\n"), Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Both, WordWrap = false, Dock = DockStyle.Fill };
            form.Controls.Add(box);
            form.Shown += (s, e) => box.Select(0, 0);
            Application.Run(form);
        }
    }
}
