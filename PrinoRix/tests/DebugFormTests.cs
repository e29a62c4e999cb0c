/*
 * Tests formDebug, the window behind formMain's Debug button, through its controls and through the
 * files it reads and writes in the working folder: opt.txt for options, class_enable.txt for
 * per-class trace flags, and debug.log for the trace. Options writes opt.txt before the rig
 * starts, so the form reads those values when it opens. Each test then checks the form's text box,
 * the engine's statics and the file contents after each action. Modal boxes the form shows are
 * answered by a timer armed before the button press, because the press does not return until the
 * box closes.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using DshEngClass;
using Xunit;
using static PrinoRix.Tests.CeFormTests;

namespace PrinoRix.Tests
{
    /// <summary>formDebug opened from formMain's Debug button; its files are in DshEng4/bin, the program's folder.</summary>
    public class DebugFormTests
    {
        /// <summary>Hands the next modal box to the answer while it is shown.</summary>
        static void OnNextBox(Action<Form> answer)
        {
            // The tick runs on the UI thread. A modal box keeps pumping messages, so the timer
            // fires while the press that opened the box is still waiting.
            var t = new Timer { Interval = 50 };
            t.Tick += (s, e) =>
            {
                // Any visible modal form is taken as the box, so only one should be open at a
                // time.
                var box = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Modal && f.Visible);
                if (box == null) return;
                // The timer is stopped before answering, so the answer runs once.
                t.Stop();
                t.Dispose();
                answer(box);
            };
            t.Start();
        }

        /// <summary>Answers the next confirmation box (DlgConfirm) with yes or no while it is shown.</summary>
        internal static void Answer(bool yes) { OnNextBox(box => box.DialogResult = yes ? DialogResult.Yes : DialogResult.No); }

        /// <summary>Types the text into the next input box (DlgBox) and presses OK, or Cancel when the text is null.</summary>
        internal static void Type(string text)
        {
            OnNextBox(box =>
            {
                // Only the box's first TextBox is filled. Setting DialogResult on a modal form
                // closes it.
                if (text != null) box.Controls.OfType<TextBox>().First().Text = text;
                box.DialogResult = text != null ? DialogResult.OK : DialogResult.Cancel;
            });
        }

        /// <summary>Allocates an id through the form's input box.</summary>
        internal static void Alloc(Form f, string id)
        {
            // The answer is armed before the press because the input box would block it; a null id
            // cancels the box.
            Type(id);
            Press(f, "btnAlloc");
        }

        /// <summary>A check box clicked by the user (it toggles, then its Click handler runs).</summary>
        static void Tick(Form f, string name)
        {
            var ck = Ctl<CheckBox>(f, name);
            // OnClick is protected, so it is invoked by reflection. The virtual call reaches
            // CheckBox.OnClick, which with AutoCheck flips Checked before raising Click, just as a
            // user's click does.
            typeof(Control).GetMethod("OnClick", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic)
                .Invoke(ck, new object[] { EventArgs.Empty });
        }

        static formDebug OpenDebug(Rig rig)
        {
            formDebug.close_enable = false;              // as in a running program (a closed window set it)
            return Open<formDebug>(rig, "btnDebug");
        }

        /// <summary>opt.txt as formDebug saves it: send/recv mask, socket log, class log, trace log, trace display.</summary>
        static void Options(int sendRecv, bool socket, bool logA, bool trace, bool logD)
        {
            // Lines alternate key and value. Bools print as True or False, and the memory-leak
            // flag is always written False.
            File.WriteAllText("opt.txt", "opt_eng_send_recv_log\n" + sendRecv + "\nopt_dshdr2_socket_log\n" + socket + "\nopt_class_logA\n" + logA
                + "\nopt_master_trace_log\n" + trace + "\nopt_class_logD\n" + logD + "\nopt_mem_leak_ck_flag\nFalse\n");
        }

        static string Row(string cls, int n, int d, int fin)
        {
            // Mirrors one count line of the form's output: the name is padded to 22 and each count
            // right-aligned in 7. Row("DshAlarm", 2, 1, 0) gives " DshAlarm", spaces to column 23,
            // then " new=      2  dis=      1  (fin=      0)".
            return " " + cls.PadRight(22) + " new=" + n.ToString().PadLeft(7) + "  dis=" + d.ToString().PadLeft(7) + "  (fin=" + fin.ToString().PadLeft(7) + ")";
        }

        /// <summary>
        /// Carriage returns are dropped so that expected text can use \n alone.
        /// </summary>
        static string Text(Form f) { return Ctl<TextBox>(f, "txtLog").Text.Replace("\r", ""); }

        [Fact]
        public void OneInstanceHiddenOnCloseAndShownAgain()
        {
            using (var rig = new Rig())
            {
                var f = OpenDebug(rig);
                // The main button is disabled while the form is up. Closing only hides the form,
                // so the same instance comes back and only one exists.
                Assert.False(rig.Ctl("btnDebug").Enabled);
                Press(f, "btnClose");
                Assert.False(f.Visible);
                Assert.False(f.IsDisposed);
                Assert.True(rig.Ctl("btnDebug").Enabled);
                rig.Click("btnDebug");
                Assert.True(f.Visible);
                Assert.Single(Application.OpenForms.OfType<formDebug>());
            }
        }

        [Fact]
        public void OptionsAreAppliedSavedAndReadBackOnTheNextOpening()
        {
            Options(1, false, false, false, true);
            using (var rig = new Rig())
            {
                var f = OpenDebug(rig);
                // Mask 1 checks only the receive box. Ticking the send box adds 2, giving mask 3,
                // which is saved at once.
                Assert.True(Ctl<CheckBox>(f, "ckGemLibRecvQ").Checked);      // read back from opt.txt
                Assert.False(Ctl<CheckBox>(f, "ckGemLibSendQ").Checked);
                Assert.Equal(1, DshEngine.engine_debug_mode);
                Tick(f, "ckGemLibSendQ");
                Assert.Equal(3, DshEngine.engine_debug_mode);
                Assert.Contains("opt_eng_send_recv_log\n3\n", File.ReadAllText("opt.txt"));
                rig.HostSend("S1F1 W");                                     // the engine logs both messages
                rig.WaitUntil(() => Text(f).Contains("RECV S1F1 W") && Text(f).Contains("SEND S1F2"), "message trace");
                Tick(f, "ckDshdr2Socket");
                Assert.Contains("opt_dshdr2_socket_log\nTrue\n", File.ReadAllText("opt.txt"));
                rig.HostSend("S1F1 W");
                rig.WaitUntil(() => Text(f).Contains("socket send S1F2"), "socket dump");
                // Clearing the socket box and both queue boxes brings the mask back to 0, and
                // every change is saved to opt.txt.
                Tick(f, "ckDshdr2Socket");
                Tick(f, "ckGemLibSendQ");
                Tick(f, "ckGemLibRecvQ");
                Assert.Equal(0, DshEngine.engine_debug_mode);
                Assert.Contains("opt_eng_send_recv_log\n0\nopt_dshdr2_socket_log\nFalse\n", File.ReadAllText("opt.txt"));
            }
        }

        [Fact]
        public void ClassTraceOnOffPerClassAndAllIsSavedAndTraced()
        {
            Options(0, false, false, true, true);
            using (var rig = new Rig())
            {
                var f = OpenDebug(rig);
                Press(f, "btnDisableAll");
                // All 146 flag slots are 0 after disable-all. Enable-all below sets only the
                // leading slots that have a class name in cbDbgX.
                Assert.Equal(Enumerable.Repeat("0", 146), Flags());
                Choose(f, "cbDbgX", "DshCE");
                // DshCE's index in cbDbgX is also its slot in class_enable.txt.
                int x = Ctl<ComboBox>(f, "cbDbgX").SelectedIndex;
                Ctl<ComboBox>(f, "cbEnable").SelectedIndex = 1;
                Press(f, "btnSet");
                Assert.Contains(" set class DshCE Enabled\n  DshCE = Enabled", Text(f));
                Assert.Equal("1", Flags()[x]);
                Assert.Equal(1, Flags().Count(v => v == "1"));
                // With only DshCE on, its new and Dispose lines must appear on screen, and
                // DshAlarm, still off, must not.
                new DshCE(2).Dispose();                                      // traced on screen and in debug.log
                rig.WaitUntil(() => Text(f).Contains(" DshCE new ("), "trace of the class");
                Assert.Contains(" DshCE Dispose (", Text(f));
                Assert.DoesNotContain("DshAlarm", Text(f));
                Press(f, "btnEnableAll");
                int classes = Ctl<ComboBox>(f, "cbDbgX").Items.Cast<string>().Count(n => n != "");   // the engine's classes
                Assert.Equal(Enumerable.Repeat("1", classes), Flags().Take(classes));
                Press(f, "btnDisableAll");
                Assert.Equal(Enumerable.Repeat("0", 146), Flags());
                Press(f, "btnClose");
                Assert.Contains(" DshCE new (", ReadShared("debug.log"));
            }
        }

        /// <summary>
        /// The file holds a name line and then a flag line for each class, so the odd-indexed lines
        /// are the flags. For example, lines A, 0, B, 1 give 0 and 1.
        /// </summary>
        static string[] Flags() { return File.ReadAllLines("class_enable.txt").Where((l, i) => i % 2 == 1).ToArray(); }

        internal static string ReadShared(string path)
        {
            // FileShare.ReadWrite allows reading while another handle has the file open for
            // writing.
            using (var s = new FileStream(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            using (var r = new StreamReader(s)) return r.ReadToEnd();
        }

        [Fact]
        public void CountsOneAllUsedAndMismatchedAndClearing()
        {
            Options(0, false, false, false, false);
            using (var rig = new Rig())
            {
                var f = OpenDebug(rig);
                // Counts are cleared first, so DshAlarm shows only this test's two creations and
                // one disposal.
                Press(f, "btnClearAllCount");
                new DshAlarm(1).Dispose();
                new DshAlarm(1);                                             // not disposed
                Choose(f, "cbDbgX", "DshAlarm");
                Press(f, "btnCount");
                Assert.Contains("<個別表示>\n" + Row("DshAlarm", 2, 1, 0), Text(f));
                Press(f, "btnAllCount");
                // Substring(0, 28) keeps the space, the 22-wide name and " new=", so only DshCE's
                // presence in the all-count list is checked.
                Assert.Contains(Row("DshCE", 0, 0, 0).Substring(0, 28), Text(f));
                Press(f, "btnUse");
                // Both the in-use list and the mismatch list must include DshAlarm with new 2. The
                // mismatch list shows dis 1 because one instance was never disposed.
                Assert.Matches(@"<new/dis/fin実績ｸﾗｽ表示>\n( \w+ +new=.*\n)* DshAlarm +new=      2.*\n( \w+ +new=.*\n)*    total \d+", Text(f));
                Press(f, "btnNEQ");
                Assert.Matches(@"<new/disｶｳﾝﾄ不一致表示>\n( \w+ +new=.*\n)* DshAlarm +new=      2  dis=      1", Text(f));
                Press(f, "btnClearAllCount");
                Press(f, "btnCount");
                Assert.EndsWith(Row("DshAlarm", 0, 0, 0) + "\n", Text(f));
                Press(f, "btnErase");
                Assert.Equal("", Text(f));
            }
        }

        [Fact]
        public void EraseDropsTheKeptLinesAndATrimShowsTheNewest()
        {
            Options(0, false, false, false, false);
            using (var rig = new Rig())
            {
                var f = OpenDebug(rig);
                // OutLog is private and is called directly to fill the box quickly.
                var log = typeof(formDebug).GetMethod("OutLog", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance);
                for (int i = 1; i <= 600; i++) log.Invoke(f, new object[] { "old " + i });
                Press(f, "btnErase");
                for (int i = 1; i <= 2401; i++) log.Invoke(f, new object[] { "new " + i });
                // Had erase kept the 600 old lines, 3001 lines would be present here and some old
                // ones would remain.
                Assert.DoesNotContain("old ", Text(f));
                for (int i = 2402; i <= 3001; i++) log.Invoke(f, new object[] { "new " + i });
                // After 3001 new lines the box holds new 501 through new 3001, which is 2501
                // lines.
                Assert.StartsWith("new 501\n", Text(f));
                Assert.EndsWith("\nnew 3001\n", Text(f));
            }
        }

        [Fact]
        public void ResetOfDebugLogOnlyAfterYes()
        {
            // Only the class log option is on, and the disposal traces must still reach debug.log.
            Options(0, false, true, false, false);
            using (var rig = new Rig())
            {
                var f = OpenDebug(rig);
                new DshCE(2).Dispose();
                rig.WaitUntil(() => ReadShared("debug.log").Contains("DshCE Dispose"), "trace in debug.log");
                // The answer is armed before each press because the confirmation blocks it. No
                // keeps the file, yes empties it, and later traces go to the emptied file.
                Answer(false);
                Press(f, "btnResetFile");
                Assert.Contains("DshCE Dispose", ReadShared("debug.log"));
                Answer(true);
                Press(f, "btnResetFile");
                Assert.Equal("", ReadShared("debug.log"));
                new DshAlarm(1).Dispose();
                rig.WaitUntil(() => ReadShared("debug.log").Contains("DshAlarm Dispose"), "new trace in the new file");
            }
        }
    }
}
