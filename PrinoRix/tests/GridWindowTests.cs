/*
 * Drives the program's grid window through the variable forms and the main window, and calls the
 * ValreTec grid library directly on grids the tests build themselves. Each window test builds a
 * rig with NewRig, so the grid window finds its timer_*.txt in the program folder. Grid, Dgv, Row
 * and Menu then reach the newest grid window, its cells and its menu items. WithDialog answers
 * modal dialogs from a timer on the test thread, TextDrawn checks what was painted, and
 * CloseViewerOf ends the external viewer that an export starts. Dispose removes only the timer
 * files that did not exist when the test instance was made.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Xunit;

namespace PrinoRix.Tests
{
    /// <summary>The grid window (formDgv) opened from a variable form's button or from formMain's report grid button.</summary>
    public class GridWindowTests : IDisposable
    {
        /// <summary>
        /// These are the suffixes of the timer files that Dispose may remove; TimerFile turns "sv"
        /// into timer_sv.txt in the program folder.
        /// </summary>
        static readonly string[] Kinds = { "ec", "sv", "dv", "v", "ce", "rp", "al" };
        /// <summary>
        /// This is taken when xUnit builds the test instance, before the test runs, so Dispose can
        /// tell files a test wrote from ones already there. For example, if only timer_ec.txt
        /// existed beforehand, Dispose deletes any of the other six but leaves that one.
        /// </summary>
        readonly string[] before = Kinds.Where(k => File.Exists(TimerFile(k))).ToArray();

        /// <summary>Removes the timer files the grids of a test wrote, so the folder stays as it was.</summary>
        public void Dispose() { foreach (var k in Kinds.Except(before)) File.Delete(TimerFile(k)); }

        /// <summary>
        /// Returns the most recently opened grid window. Last throws InvalidOperationException when
        /// none is open, so a grid that failed to open fails the test here.
        /// </summary>
        static Form Grid() { return Application.OpenForms.Cast<Form>().Last(f => f.GetType().Name == "formDgv"); }
        static DataGridView Dgv(Form grid) { return Rig.Field<DataGridView>(grid, "dgv"); }
        /// <summary>
        /// PerformClick runs the item's click handler, as the operator's menu choice would.
        /// </summary>
        static void Menu(Form grid, string item) { Rig.Field<ToolStripMenuItem>(grid, item).PerformClick(); }
        /// <summary>
        /// The grid's refresh timer, whose Enabled and Interval the timer tests compare with the
        /// timer file.
        /// </summary>
        static Timer Timer1(Form grid) { return Rig.Field<Timer>(grid, "timer1"); }

        /// <summary>The cells of the first row whose name column holds name.</summary>
        static string[] Row(Form grid, string name)
        {
            var dgv = Dgv(grid);
            // Column 1 holds the name. Prefixing "" turns a null cell into an empty string, so
            // neither the comparison nor the returned cells ever hold null.
            for (int i = 0; i < dgv.RowCount; i++)
                if ("" + dgv[1, i].Value == name)
                    return Enumerable.Range(0, dgv.ColumnCount).Select(j => "" + dgv[j, i].Value).ToArray();
            // With no match the result is null, so a caller that indexes it fails with
            // NullReferenceException rather than a readable assertion.
            return null;
        }

        /// <summary>Runs open, which shows a modal dialog, and answers the dialog from a timer on this thread.</summary>
        static void WithDialog(Action open, Func<Form, bool> isDialog, Action<Form> answer)
        {
            bool answered = false;
            // A WinForms timer ticks on this thread's message loop. The modal dialog that open()
            // shows runs its own loop, so the ticks still arrive while open() is blocked.
            var t = new Timer { Interval = 50 };
            t.Tick += (s, e) =>
            {
                // LastOrDefault picks the newest matching form, and the Visible check waits until
                // the dialog is actually on screen before answering it.
                var d = Application.OpenForms.Cast<Form>().LastOrDefault(isDialog);
                if (d == null || !d.Visible) return;
                // Stopping before answer keeps a later tick from answering again while answer's
                // own actions, such as a click that closes the dialog, are still running.
                t.Stop();
                answered = true;
                answer(d);
            };
            t.Start();
            // Returns once answer has closed the dialog, or at once if open() shows no dialog.
            open();
            t.Dispose();
            // Fails when no matching dialog became visible while open() ran.
            Assert.True(answered);
        }

        /// <summary>Whether the grid as painted shows dark (text) pixels inside the cell.</summary>
        static bool TextDrawn(DataGridView dgv, int column, int row)
        {
            // With cutOverflow false the rectangle is the whole cell. For a cell not on screen it
            // is empty, the loops below never run, and the result is false.
            var cell = dgv.GetCellDisplayRectangle(column, row, false);
            using (var bmp = new System.Drawing.Bitmap(dgv.Width, dgv.Height))
            {
                // DrawToBitmap paints the control as it appears, so the check sees the rendered
                // text rather than the cell's value.
                dgv.DrawToBitmap(bmp, new System.Drawing.Rectangle(0, 0, dgv.Width, dgv.Height));
                // One pixel is skipped on each side to leave out the grid lines. A pixel with
                // brightness below 0.3 counts as text, so a light background alone gives false.
                for (int x = cell.Left + 1; x < cell.Right - 1; x++)
                    for (int y = cell.Top + 1; y < cell.Bottom - 1; y++)
                        if (bmp.GetPixel(x, y).GetBrightness() < 0.3f) return true;
            }
            return false;
        }

        /// <summary>
        /// Files sit in the test's base directory, which NewRig makes the program's BASE_DIR; for
        /// "dv" the path ends in timer_dv.txt.
        /// </summary>
        static string TimerFile(string kind) { return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "timer_" + kind + ".txt"); }

        /// <summary>The rig with BASE_DIR at DshEng4/bin, the program's folder (in the test process Application.StartupPath
        /// is the test runner's folder), so the grids keep their timer_*.txt where the program does.</summary>
        static Rig NewRig()
        {
            var rig = new Rig();
            // TrimEnd drops the trailing separator that BaseDirectory ends with, leaving the
            // folder path without it.
            rig.Form.BASE_DIR = AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar);
            return rig;
        }

        /// <summary>
        /// Runs once per variable form. After the value is set to 42 through the form, the grid row
        /// for that variable must read id, format and 42 in columns 2 to 4; for Int4Test on formEC
        /// that is 1027, I4, 42.
        /// </summary>
        [Theory]
        [InlineData("btnEc", "formEC", "EC - 装置定数一覧表", "Int4Test", "1027", "I4")]
        [InlineData("btnSv", "formSV", "SV - 装置状態変数一覧表", "SpoolCountTotal", "8233", "U4")]
        [InlineData("btnDv", "formDV", "DVVAL - 装置データ変数一覧表", "Temp1", "8302", "F4")]
        [InlineData("btnV", "formV", "V  - 装置変数", "Temp2", "8304", "F8")]
        public void EachFormsGridButtonShowsItsVariablesAndClosingReenablesIt(string button, string form, string title, string name, string id, string fmt)
        {
            using (var rig = NewRig())
            {
                var vf = new VarForm(rig, button, form);
                vf.Select(name);
                // Set returns the form's result text, and "set OK" confirms the value was stored
                // before the grid opens.
                Assert.Contains("set OK", vf.Set("42"));
                vf.Press("btnShowDgv");
                var show = (Button)Rig.Field<Control>(vf.F, "btnShowDgv");
                // While its grid is open, the form's show button stays disabled; menuExit enables
                // it again.
                Assert.False(show.Enabled);
                var grid = Grid();
                Assert.Equal(title, grid.Text);
                var row = Row(grid, name);
                Assert.Equal(new[] { id, fmt, "42" }, row.Skip(2).ToArray());
                // Checks the painting, not only the data: the first row's name cell must show dark
                // pixels.
                Assert.True(TextDrawn(Dgv(grid), 1, 0), "the first name is drawn");
                Menu(grid, "menuExit");
                Assert.True(show.Enabled);
                // The grid window must be closed, not just hidden.
                Assert.DoesNotContain(grid, Application.OpenForms.Cast<Form>());
            }
        }

        [Fact]
        public void RefreshShowsValuesSetAfterTheGridOpened()
        {
            using (var rig = NewRig())
            {
                var ec = new VarForm(rig, "btnEc", "formEC");
                ec.Press("btnShowDgv");
                var grid = Grid();
                ec.Select("Int2Test");
                Assert.Contains("set OK", ec.Set("-77"));
                // The grid keeps the values it read when it opened, so the new -77 appears in
                // column 4, the value column, only after the refresh menu item.
                Assert.Equal("0", Row(grid, "Int2Test")[4]);
                Menu(grid, "mrenuRefresh");
                Assert.Equal("-77", Row(grid, "Int2Test")[4]);
                Menu(grid, "menuExit");
            }
        }

        [Fact]
        public void PeriodicRefreshUsesThePeriodSetInTheDialogAndIsKeptInTheTimerFile()
        {
            // Starting with no timer_sv.txt makes the grid open with its defaults, timer off and a
            // period of 3 seconds, as the asserts below check.
            File.Delete(TimerFile("sv"));
            try
            {
                using (var rig = NewRig())
                {
                    var sv = new VarForm(rig, "btnSv", "formSV");
                    sv.Press("btnShowDgv");
                    var grid = Grid();
                    Assert.False(Timer1(grid).Enabled);
                    WithDialog(() => Menu(grid, "menuTimerInterval"), f => f.GetType().Name == "formTimerValue", d =>
                    {
                        // The dialog shows the current period in seconds; setting 1 gives an
                        // Interval of 1000 ms.
                        Assert.Equal(3m, Rig.Field<NumericUpDown>(d, "nudTime").Value);
                        Rig.Field<NumericUpDown>(d, "nudTime").Value = 1;
                        ((Button)d.AcceptButton).PerformClick();
                    });
                    Assert.Equal(1000, Timer1(grid).Interval);
                    Menu(grid, "menuTimerOn");
                    Assert.True(Timer1(grid).Enabled);

                    sv.Select("SV_I4Test");
                    Assert.Contains("set OK", sv.Set("5150"));
                    // Waits up to 3000 ms for a tick to reload the grid; with a 1-second period
                    // about three ticks fit in that time.
                    rig.WaitUntil(() => Row(grid, "SV_I4Test")[4] == "5150", "periodic refresh", 3000);

                    Menu(grid, "menuExit");
                    // Closing the grid writes its state as two lines: the word ON or OFF, then the
                    // period in seconds.
                    Assert.Equal(new[] { "ON", "1" }, File.ReadAllLines(TimerFile("sv")));

                    // Reopening reads the file back, so the timer starts enabled at 1000 ms
                    // without any menu choice.
                    sv.Press("btnShowDgv");
                    grid = Grid();
                    Assert.True(Timer1(grid).Enabled);
                    Assert.Equal(1000, Timer1(grid).Interval);
                    Menu(grid, "menuTimerOff");
                    Assert.False(Timer1(grid).Enabled);
                    Menu(grid, "menuExit");
                    // Turning the timer off is kept too, with the period unchanged.
                    Assert.Equal(new[] { "OFF", "1" }, File.ReadAllLines(TimerFile("sv")));
                }
            }
            finally { File.Delete(TimerFile("sv")); }
        }

        /// <summary>
        /// Each case writes timer_dv.txt before the grid opens. "ON\n7" gives a running timer at
        /// 7000 ms. "OFF\n11" stays off, and since 11 is past ten seconds it falls back to 3000.
        /// "on\n-1" is not read as ON, and -1 also falls back to 3000. "ON\n0" runs, but 0 falls
        /// back to 3000.
        /// </summary>
        [Theory]
        [InlineData("ON\n7", true, 7000)]
        [InlineData("OFF\n11", false, 3000)]
        [InlineData("on\n-1", false, 3000)]
        [InlineData("ON\n0", true, 3000)]
        public void TheTimerFileSetsOnOffAndAPeriodWithinTenSeconds(string text, bool on, int interval)
        {
            // The appended newline ends the last line the way the grid's own two-line file does.
            File.WriteAllText(TimerFile("dv"), text + "\n");
            try
            {
                using (var rig = NewRig())
                {
                    var dv = new VarForm(rig, "btnDv", "formDV");
                    dv.Press("btnShowDgv");
                    var grid = Grid();
                    Assert.Equal(on, Timer1(grid).Enabled);
                    // The On menu item is enabled only while the timer is off.
                    Assert.Equal(!on, Rig.Field<ToolStripMenuItem>(grid, "menuTimerOn").Enabled);
                    Assert.Equal(interval, Timer1(grid).Interval);
                    Menu(grid, "menuExit");
                }
            }
            finally { File.Delete(TimerFile("dv")); }
        }

        /// <summary>Waits up to ten seconds for the file viewer started with the file, then ends it.</summary>
        static void CloseViewerOf(string file)
        {
            // Polls every 100 ms until the ten-second deadline. Each pass scans /proc, the Linux
            // process table, for a process whose command line names both fileview.exe and the
            // file.
            for (var deadline = DateTime.Now.AddSeconds(10); DateTime.Now < deadline; System.Threading.Thread.Sleep(100))
                foreach (var d in Directory.GetDirectories("/proc"))
                {
                    string cmd;
                    // Entries that are not processes, or processes that exit during the scan, give
                    // no readable cmdline and are skipped.
                    try { cmd = File.ReadAllText(Path.Combine(d, "cmdline")); }
                    catch (Exception e) when (e is IOException || e is UnauthorizedAccessException) { continue; }
                    // cmdline holds the arguments separated by NUL characters, so Contains matches
                    // the program name and the file path as substrings of the whole line.
                    if (!cmd.Contains("fileview.exe") || !cmd.Contains(file)) continue;
                    // The directory name is the process id; only the first matching viewer is
                    // killed.
                    Process.GetProcessById(int.Parse(Path.GetFileName(d))).Kill();
                    return;
                }
            Assert.Fail("no file viewer showing " + file);
        }

        [Fact]
        public void HtmlExportWritesTheGridToTheChosenFileAndShowsItInTheViewer()
        {
            // A fresh folder per run keeps the export apart from other runs. The space in the file
            // name checks that such a path survives the save dialog and reaches the viewer's
            // command line, which CloseViewerOf matches.
            string dir = Path.Combine(Path.GetTempPath(), "prinorix-html-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            string html = Path.Combine(dir, "ec grid.html");
            try
            {
                using (var rig = NewRig())
                {
                    var ec = new VarForm(rig, "btnEc", "formEC");
                    ec.Select("Int4Test");
                    Assert.Contains("set OK", ec.Set("-321"));
                    ec.Press("btnShowDgv");
                    var grid = Grid();
                    // The save dialog is found by its title. The combo box showing the default
                    // EC_info.html receives the full path before Save is clicked.
                    WithDialog(() => Menu(grid, "menuHtml"), f => f.Text == "情報一覧表保存ﾌｧｲﾙ名を指定してください。", d =>
                    {
                        var name = d.Controls.OfType<ComboBox>().Single(c => c.Text == "EC_info.html");
                        name.Text = html;
                        d.Controls.OfType<Button>().Single(b => b.Text == "Save").PerformClick();
                    });
                    // The export is read as Shift_JIS, so the Japanese title compares correctly.
                    string text = File.ReadAllText(html, System.Text.Encoding.GetEncoding("Shift_JIS"));
                    Assert.Contains("EC - 情報一覧表", text);
                    Assert.Contains("Int4Test", text);
                    Assert.Contains("-321", text);
                    CloseViewerOf(html);        // App.config's IEProgram
                    Menu(grid, "menuExit");
                }
            }
            finally { Directory.Delete(dir, true); }
        }

        [Fact]
        public void CsvExampleExportsTheGridInBothModesAndShowsEachFile()
        {
            string dir = Path.Combine(Path.GetTempPath(), "valretec-csv-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            try
            {
                // Runs the example program under mono with the temporary folder as its working
                // directory, where it writes example_0.csv and example_1.csv.
                var start = new ProcessStartInfo("mono", "\"" + Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ValreTecCsvExample.exe") + "\"")
                    { WorkingDirectory = dir, UseShellExecute = false };
                // WaitForExit returns false, failing the test, if the program has not exited
                // within 30 seconds.
                using (var p = Process.Start(start)) Assert.True(p.WaitForExit(30000));
                var sjis = System.Text.Encoding.GetEncoding("Shift_JIS");
                string plain = File.ReadAllText(Path.Combine(dir, "example_0.csv"), sjis), marked = File.ReadAllText(Path.Combine(dir, "example_1.csv"), sjis);
                // Mode 0 starts with the quoted header row and ends its lines with a bare LF.
                Assert.StartsWith("\"ID\",\"Name\",\"Value\"\n", plain);
                Assert.Contains(",\"Mdln\",", plain);
                // Mode 1 wraps the same Mdln value in angle brackets.
                Assert.Contains(",\"<Mdln>\",", marked);
                // Each export opens its file in the viewer, so both viewers must be found and
                // ended.
                CloseViewerOf(Path.Combine(dir, "example_0.csv"));
                CloseViewerOf(Path.Combine(dir, "example_1.csv"));
            }
            finally { Directory.Delete(dir, true); }
        }

        // ---- the grid library on a grid of its caller ----

        [Fact]
        public void RowsAndColumnsOutsideTheGridAreRefused()
        {
            using (var dgv = new DataGridView())
            {
                // InitSet and SetHeaderColumnSize build a grid that the asserts treat as 2 columns
                // by 3 rows.
                var g = new ValreTec.PrilavelDgv();
                g.InitSet(dgv, 2, 3, 8, 16, 20);
                g.SetHeaderColumnSize(new[] { 5, 5 }, new[] { "a", "b" });
                g.Draw();
                var data = new string[3];
                // Rows -1 and 3 sit on each side of rows 0 to 2, so Put and Remove return false
                // and Get returns -1.
                foreach (int row in new[] { -1, 3 })
                {
                    Assert.False(g.PutRowData(row, new[] { "x", "y" }));
                    Assert.Equal(-1, g.GetRowData(row, data));
                    Assert.False(g.RemoveRow(row));
                }
                // Likewise, columns -1 and 2 lie outside columns 0 and 1.
                foreach (int column in new[] { -1, 2 })
                {
                    Assert.False(g.PutColumnData(column, new[] { "x" }));
                    Assert.Equal(-1, g.GetColumnData(column, data));
                }
                // The refused calls leave the row count at 3, so no row was added or removed.
                Assert.Equal(3, dgv.RowCount);
            }
        }

        [Fact]
        public void HtmlOfAPlainGridUsesTheColoursItShowsAndAGridWithNoRowsIsWritten()
        {
            string dir = Path.Combine(Path.GetTempPath(), "valretec-html-" + Guid.NewGuid().ToString("N"));
            try
            {
                // AllowUserToAddRows false keeps out the extra new-row line, so the first export
                // really has no rows.
                using (var dgv = new DataGridView { ColumnCount = 2, AllowUserToAddRows = false })
                {
                    // The folder is not created beforehand, so the export is expected to create
                    // it.
                    ValreTec.PrilavelDgvHtml.MakeHtmlFile(dgv, Path.Combine(dir, "empty.html"), "t");
                    Assert.Contains("</TABLE>", File.ReadAllText(Path.Combine(dir, "empty.html")));
                    dgv.Rows.Add("1", "abc");
                    ValreTec.PrilavelDgvHtml.MakeHtmlFile(dgv, Path.Combine(dir, "plain.html"), "t");
                    string html = File.ReadAllText(Path.Combine(dir, "plain.html"));
                    Assert.Contains("bgcolor=\"#FFFFFF\">", html);                     // the cells' own white, not black
                    // No cell colour is written as black.
                    Assert.DoesNotContain("#000000", html);
                }
            }
            finally { Directory.Delete(dir, true); }
        }

        [Fact]
        public void CsvDoublesQuotesInAFieldAndAMissingViewerLeavesTheFileSaved()
        {
            string dir = Path.Combine(Path.GetTempPath(), "valretec-csv-" + Guid.NewGuid().ToString("N"));
            // excel_program is static and shared by every grid in the process, so the old value is
            // kept here and restored in finally.
            string old = ValreTec.PrilavelDgvCsv.excel_program;
            try
            {
                using (var dgv = new DataGridView { ColumnCount = 2, AllowUserToAddRows = false })
                {
                    dgv.Columns[0].HeaderText = "a\"b";
                    dgv.Rows.Add("1", "x\"y");
                    // The viewer path does not exist, so opening the saved file fails after the
                    // save.
                    ValreTec.PrilavelDgvCsv.SetExcelProgram(Path.Combine(dir, "no-viewer.exe"));
                    string file = Path.Combine(dir, "quotes.csv");
                    // -2 is not the 0 the check expects, so a call that never assigned ret would
                    // fail the assert.
                    int ret = -2;
                    // The failed viewer start shows a modal form, which the f.Modal match catches
                    // and closes. DgvOutCsv is still expected to return 0, since the file was
                    // written.
                    WithDialog(() => ret = ValreTec.PrilavelDgvCsv.DgvOutCsv(dgv, file, 0), f => f.Modal, d => d.Close());
                    Assert.Equal(0, ret);
                    // A quote inside a field is doubled: a"b in the header becomes "a""b", and x"y
                    // becomes "x""y" followed by LF.
                    Assert.StartsWith("\"a\"\"b\",", File.ReadAllText(file));
                    Assert.Contains(",\"x\"\"y\"\n", File.ReadAllText(file));
                }
            }
            finally
            {
                ValreTec.PrilavelDgvCsv.SetExcelProgram(old);
                Directory.Delete(dir, true);
            }
        }

        [Fact]
        public void ReportGridFromTheMainWindowListsReportsWithTheirVariables()
        {
            using (var rig = NewRig())
            {
                // The main window's report grid button disables itself while its grid is open.
                rig.Click("btnRpDgv");
                Assert.False(rig.Ctl("btnRpDgv").Enabled);
                var grid = Grid();
                Assert.Equal("Report - レポート情報一覧表", grid.Text);
                var dgv = Dgv(grid);
                // r is the row naming SubstAtSource; columns 2 to 5 of that row and of the next
                // one are compared.
                int r = Enumerable.Range(0, dgv.RowCount).First(i => "" + dgv[1, i].Value == "SubstAtSource");
                Assert.Equal(new[] { "15856", "0", "SubstID", "8208" }, Enumerable.Range(2, 4).Select(j => "" + dgv[j, r].Value));
                // The row below carries only the report's second entry, index 1, LotId with 8207,
                // and leaves column 2 empty.
                Assert.Equal(new[] { "", "1", "LotId", "8207" }, Enumerable.Range(2, 4).Select(j => "" + dgv[j, r + 1].Value));
                Menu(grid, "menuExit");
                Assert.True(rig.Ctl("btnRpDgv").Enabled);
            }
        }
    }
}
