/*
 * Drives formCE through its own buttons, combo boxes and text boxes, which are reached by private
 * field name through reflection, and checks results in the rig's form log and in the host's
 * message log. Each test builds a fresh Rig in a using block and opens the form by clicking
 * formMain's CE button. It then presses controls in the order a user would, waiting for log text
 * before any step that depends on it. The send count is a static that outlives the form, so tests
 * compare it against a value read before the send rather than against zero. The static helpers
 * here are imported by the other form test classes through using static.
 */
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using Xunit;

namespace PrinoRix.Tests
{
    /// <summary>formCE opened from formMain's CE button, driven through its own handlers, the host stand-in as peer.</summary>
    public class CeFormTests
    {
        /// <summary>Opens a test form from formMain's button as a user does and waits until it is loaded.</summary>
        internal static T Open<T>(Rig rig, string button) where T : Form
        {
            rig.Click(button);
            T f = null;
            // The found form is assigned inside the lambda so it can be returned. Visible must
            // also hold, so a form that is listed in OpenForms but not yet shown does not end the
            // wait.
            rig.WaitUntil(() => (f = Application.OpenForms.OfType<T>().FirstOrDefault()) != null && f.Visible, typeof(T).Name);
            return f;
        }

        /// <summary>
        /// Lookups go by field name through Rig.Field, so a renamed field is only found out when a
        /// test runs.
        /// </summary>
        internal static T Ctl<T>(Form f, string name) where T : class { return Rig.Field<T>(f, name); }
        internal static void Press(Form f, string button) { Ctl<Button>(f, button).PerformClick(); }

        /// <summary>Chooses the combo entry whose text is the given name.</summary>
        internal static void Choose(Form f, string combo, string item)
        {
            var cb = Ctl<ComboBox>(f, combo);
            // IndexOf gives -1 for a text that is not in the list, and SelectedIndex -1 clears the
            // selection. The assert then names the missing item instead of letting the test go on
            // with nothing chosen.
            cb.SelectedIndex = cb.Items.IndexOf(item);
            Assert.True(cb.SelectedIndex >= 0, item);
        }

        /// <summary>The form's send count (a static that lives on from one opening of the form to the next).</summary>
        static int Sent() { return (int)typeof(formCE).GetField("s6f11_count", BindingFlags.NonPublic | BindingFlags.Static).GetValue(null); }

        /// <summary>Each row of the grid as its cells' texts joined by '|'.</summary>
        internal static List<string> Rows(DataGridView dgv)
        {
            // A null cell becomes an empty string, so cells 1, null and x give "1||x".
            return Enumerable.Range(0, dgv.RowCount)
                .Select(r => string.Join("|", Enumerable.Range(0, dgv.ColumnCount).Select(c => (dgv[c, r].Value ?? "").ToString()))).ToList();
        }

        /// <summary>Presses the button from a timer once the condition holds. A continuous send keeps the message
        /// queue busy, so a wait that pumps the queue may not get back to check the condition until it stops.</summary>
        internal static void PressWhen(Form f, string button, System.Func<bool> condition)
        {
            // A WinForms Timer ticks on the UI thread, so the condition is checked between other
            // queued messages while the send loop runs.
            var t = new Timer { Interval = 20 };
            t.Tick += (s, e) =>
            {
                // Until the condition holds, the tick returns and the timer fires again 20 ms
                // later.
                if (!condition()) return;
                // The timer is stopped and disposed before the press, so the button is pressed
                // only once.
                t.Stop();
                t.Dispose();
                Press(f, button);
            };
            t.Start();
        }

        /// <summary>
        /// The pattern is regex text and is matched over the whole host log. Counts therefore
        /// include messages from before the test's own steps unless a baseline is subtracted.
        /// </summary>
        internal static int HostCount(Rig rig, string pattern) { return Regex.Matches(rig.HostLog.ToString(), pattern).Count; }

        /// <summary>
        /// This matches an S6F11 for event 2 carrying report 10 with one U1 value 2. The \d+ skips
        /// the first U4, whose value varies from send to send.
        /// </summary>
        const string S6F11_CE2 = @"<- S6F11 W <L <U4 \d+> <U4 2> <L <L <U4 10> <L <U1 2>>>>>";

        [Fact]
        public void ListsTheEventsAndNamesTheChosenOne()
        {
            using (var rig = new Rig())
            {
                var f = Open<formCE>(rig, "btnCE");
                // The list is logged as numbered entries. The first entry must be event 2, and
                // event 15798 must appear somewhere after it.
                Press(f, "btnGetList");
                rig.WaitLog("  0. =     2 Communicating");
                rig.WaitLog(". = 15798 SlotMapVerifyOK");
                Choose(f, "cbId", "SlotMapVerifyOK");
                Press(f, "btnName");
                rig.WaitLog("    name = SlotMapVerifyOK");
            }
        }

        [Fact]
        public void LinkedReportsByOrderAllAndTheirCount()
        {
            using (var rig = new Rig())
            {
                var f = Open<formCE>(rig, "btnCE");
                Choose(f, "cbId", "SlotMapVerifyOK");
                // cbOrder picks which order btnGetRpid asks for. The expected lines pin index 1 to
                // report 3000 and index 2 to the not-exists message.
                Ctl<ComboBox>(f, "cbOrder").SelectedIndex = 1;
                Press(f, "btnGetRpid");
                rig.WaitLog("  order-1 rpid =  3000 ");
                Ctl<ComboBox>(f, "cbOrder").SelectedIndex = 2;
                Press(f, "btnGetRpid");
                rig.WaitLog("  !! order 2 - rpid not exists");
                Press(f, "getAllRpid");
                // The full list and the count must agree on two reports, 15792 first and then
                // 3000.
                rig.WaitLog("   rpcount = 2\n  0.  rpid=15792 ");
                rig.WaitLog("  1.  rpid= 3000 ");
                Press(f, "btnCount");
                rig.WaitLog("  rp_count = 2");
            }
        }

        [Fact]
        public void ContentDumpFollowsTheDisplayMode()
        {
            using (var rig = new Rig())
            {
                var f = Open<formCE>(rig, "btnCE");
                // With nothing chosen, the form works on the first event, 2. The dump shows its
                // one report and that report's one variable, format 41, size 1, value 2.
                Press(f, "btnGetContent");
                rig.WaitLog("  get_content() ei=0\n----- DshCeContent Class Information-----\n  ceid      = 2  Communicating\n  rp count  = 1\n  0. rpid = 10  Communicating");
                rig.WaitLog("    0. vid =8193  CommunicationState\n       format = 41\n       size   = 1\n       v value= 2");
                // Index 0 of cbCeDisp sets the static disp_ce_mode to 0. In that mode the next
                // dump repeats the event header but leaves out the report count line.
                Ctl<ComboBox>(f, "cbCeDisp").SelectedIndex = 0;
                Assert.Equal(0, formCE.disp_ce_mode);
                Press(f, "btnGetContent");
                // Two header lines are awaited because the first dump's header is already in the
                // log. The single match for "rp count" then shows that the second dump had none.
                rig.WaitUntil(() => Regex.Matches(rig.Log, "ceid      = 2  Communicating").Count == 2, "second dump");
                Assert.Single(Regex.Matches(rig.Log, "rp count").Cast<Match>());
            }
        }

        [Fact]
        public void RefreshRefillsBothListsFromTheEngine()
        {
            using (var rig = new Rig())
            {
                var f = Open<formCE>(rig, "btnCE");
                Choose(f, "cbId", "SlotMapVerifyOK");
                // cbCeid is emptied first, so the asserts show that the refresh refilled it rather
                // than keeping its old items.
                Ctl<ComboBox>(f, "cbCeid").Items.Clear();
                Press(f, "btnRefresh");
                // Refresh resets cbId to its first entry and puts Communicating in cbCeid, and
                // both lists end up holding the same events.
                Assert.Equal(0, Ctl<ComboBox>(f, "cbId").SelectedIndex);
                Assert.Equal("Communicating", Ctl<ComboBox>(f, "cbCeid").Text);
                Assert.Equal(Ctl<ComboBox>(f, "cbId").Items.Count, Ctl<ComboBox>(f, "cbCeid").Items.Count);
                Assert.Contains("SlotMapVerifyOK", Ctl<ComboBox>(f, "cbCeid").Items.Cast<string>());
            }
        }

        [Fact]
        public void NonBlockSendCarriesTheReportAndIsCountedInTheCallback()
        {
            using (var rig = new Rig())
            {
                var f = Open<formCE>(rig, "btnCE");
                // Read before the press; the count box must later show this value plus one.
                int sent = Sent();
                Press(f, "btnNEvent");
                // A non-blocking send logs ei at once. The callback later logs end_status 0
                // followed by a content dump.
                rig.WaitLog("  send_s6f11() ceid  = 2  Communicating\n    ei = 0");
                rig.WaitLog("  ! S6F11 send Callback() end_status = 0\n    ceid = 2  Communicating\n----- DshCeContent Class Information-----");
                rig.WaitUntil(() => HostCount(rig, S6F11_CE2) == 2, "the host gets the event");   // one at enable
                // The count box is updated in the callback, so it is awaited rather than asserted
                // straight away.
                rig.WaitUntil(() => Ctl<TextBox>(f, "txtCount").Text == (sent + 1).ToString(), "count box");
            }
        }

        [Fact]
        public void BlockSendWaitsOnItsThreadAndCounts()
        {
            using (var rig = new Rig())
            {
                var f = Open<formCE>(rig, "btnCE");
                // cbBlock index 1 selects the blocking send_wait path. Event 15798 is chosen,
                // whose S6F11 must carry report 15792 first.
                Ctl<ComboBox>(f, "cbBlock").SelectedIndex = 1;
                Choose(f, "cbCeid", "SlotMapVerifyOK");
                int sent = Sent();
                Press(f, "btnNEvent");
                rig.WaitLog("  S6F11 send_wait() ceid =15798  SlotMapVerifyOK\n    ei = 0\n    ceid = 15798  SlotMapVerifyOK");
                rig.WaitUntil(() => HostCount(rig, @"<- S6F11 W <L <U4 \d+> <U4 15798> <L <L <U4 15792> ") == 1, "the host gets the event");
                rig.WaitUntil(() => Ctl<TextBox>(f, "txtCount").Text == (sent + 1).ToString(), "count box");
            }
        }

        [Fact]
        public void ContinuousSendWaitsForEachReplyAndCountsEverySend()
        {
            using (var rig = new Rig())
            {
                var f = Open<formCE>(rig, "btnCE");
                // S6F11s already in the host log are taken as the baseline for this test's sends.
                int before = HostCount(rig, "<- S6F11 ");
                // The stop is armed before the start press. The same button both starts and stops
                // the loop, so the timer presses it again once the count box reaches 10.
                PressWhen(f, "btnContS6F11", () => int.Parse(Ctl<TextBox>(f, "txtCount").Text) >= 10);     // stop after ten replies
                Press(f, "btnContS6F11");
                // The loop is over once the button shows its idle caption again. The count box
                // must then equal the S6F11s the host saw since the baseline, and every S6F11 must
                // have its S6F12.
                rig.WaitUntil(() => Ctl<Button>(f, "btnContS6F11").Text == "連続送信開始" && HostCount(rig, "<- S6F11 ") - before == int.Parse(Ctl<TextBox>(f, "txtCount").Text)
                                    && HostCount(rig, "-> S6F12 ") == HostCount(rig, "<- S6F11 "), "count equal to the sends");
                // each send goes to the next event in the list, none twice
                var sent = Regex.Matches(rig.HostLog.ToString(), @"<- S6F11 W <L <U4 \d+> <U4 (\d+)>").Cast<Match>().Skip(before).Take(10);
                // id_list is the form's array of event ids. The first ten S6F11s after the
                // baseline must carry its first ten ids in order.
                Assert.Equal(Ctl<uint[]>(f, "id_list").Take(10).Select(id => id.ToString()), sent.Select(m => m.Groups[1].Value));
            }
        }

        [Fact]
        public void ContinuousSendWithoutWaitingStopsAfterNSends()
        {
            using (var rig = new Rig())
            {
                var f = Open<formCE>(rig, "btnCE");
                int before = HostCount(rig, "<- S6F11 ");
                Ctl<ComboBox>(f, "cbWaitMode").SelectedIndex = 1;      // 5 sends without waiting for S6F12
                Press(f, "btnContS6F11");
                // In this mode the loop stops on its own, so no PressWhen is needed.
                rig.WaitUntil(() => Ctl<Button>(f, "btnContS6F11").Text == "連続送信開始", "the loop stops");
                rig.WaitUntil(() => Ctl<TextBox>(f, "txtCount").Text == "5", "five replies");
                // The pause and DoEvents let any late reply or extra send arrive, so a sixth send
                // would show up in the counts below.
                System.Threading.Thread.Sleep(300);
                Application.DoEvents();
                Assert.Equal(5, HostCount(rig, "<- S6F11 ") - before);
                Assert.Equal("5", Ctl<TextBox>(f, "txtCount").Text);
            }
        }

        [Fact]
        public void GridListsEachEventWithItsReports()
        {
            using (var rig = new Rig())
            {
                var f = Open<formCE>(rig, "btnCE");
                Choose(f, "cbId", "SlotMapVerifyOK");
                // cbOnOff index 0 is OFF, as the enable test shows, so 15798 shows x in the grid.
                Ctl<ComboBox>(f, "cbOnOff").SelectedIndex = 0;
                Press(f, "btnSetEnable");
                Press(f, "btnShowDgv");
                formDgv g = null;
                rig.WaitUntil(() => (g = Application.OpenForms.OfType<formDgv>().FirstOrDefault()) != null, "grid");
                var dgv = g.get_dgv();
                var rows = Rows(dgv);
                // Row 0 is event number 1, Communicating, id 2, o for on, order 0 and report
                // Communicating.
                Assert.Equal("1|Communicating|2|o|0|Communicating", rows[0]);
                int i = rows.FindIndex(r => r.Contains("|SlotMapVerifyOK|15798|x|0|"));
                Assert.True(i > 0, string.Join("\n", rows));
                // The row after 15798 is a follow-on row for that event. Its three cells before
                // the order cell are empty, the order cell holds 1, and a non-empty report name
                // comes last.
                Assert.EndsWith("|||1|" + rows[i + 1].Split('|')[5], rows[i + 1]);
                Assert.NotEqual("", rows[i + 1].Split('|')[5]);
                // The last row is event number 51, LimitChange, id 15862.
                Assert.StartsWith("51|LimitChange|15862|o|0|", rows[rows.Count - 1]);    // the last event has its row
                // The grid button stays disabled while the grid is open, and closing the grid
                // enables it again.
                Assert.False(Ctl<Button>(f, "btnShowDgv").Enabled);
                g.Close();
                rig.WaitUntil(() => Ctl<Button>(f, "btnShowDgv").Enabled, "grid button again");
            }
        }

        [Fact]
        public void AllTargetSetsEveryEvent()
        {
            using (var rig = new Rig())
            {
                var f = Open<formCE>(rig, "btnCE");
                Choose(f, "cbId", "SlotMapVerifyOK");
                // With this cbTarget entry, btnSetEnable acts on every event, so event 2 also
                // reads OFF even though 15798 was chosen.
                Choose(f, "cbTarget", "全部");
                Ctl<ComboBox>(f, "cbOnOff").SelectedIndex = 0;
                Press(f, "btnSetEnable");
                Choose(f, "cbId", "Communicating");
                Press(f, "btnGetEnabled");
                rig.WaitLog("----- ceed get (on/off) -----\n** ceid = 2 Communicating\n    OFF");
            }
        }

        [Fact]
        public void DisabledEventIsRefusedInBothModesUntilEnabledAgain()
        {
            using (var rig = new Rig())
            {
                var f = Open<formCE>(rig, "btnCE");
                // Index 0 is OFF and index 1 is ON, as the following get lines show.
                Ctl<ComboBox>(f, "cbOnOff").SelectedIndex = 0;
                Press(f, "btnSetEnable");
                Press(f, "btnGetEnabled");
                rig.WaitLog("----- ceed get (on/off) -----\n** ceid = 2 Communicating\n    OFF");
                Press(f, "btnNEvent");
                // ei -5 is the refusal for a disabled event, logged in both the non-blocking and
                // the blocking mode.
                rig.WaitLog("  send_s6f11() ceid  = 2  Communicating\n    ei = -5");
                Ctl<ComboBox>(f, "cbBlock").SelectedIndex = 1;
                Press(f, "btnNEvent");
                rig.WaitLog("  S6F11 send_wait() ceid =2  Communicating\n    ei = -5");
                Ctl<ComboBox>(f, "cbOnOff").SelectedIndex = 1;
                Press(f, "btnSetEnable");
                Press(f, "btnGetEnabled");
                rig.WaitLog("----- ceed get (on/off) -----\n** ceid = 2 Communicating\n    ON");
                Press(f, "btnNEvent");
                rig.WaitLog("  S6F11 send_wait() ceid =2  Communicating\n    ei = 0");
                Assert.Equal(2, HostCount(rig, S6F11_CE2));         // the one at enable and the last
                // No callback line may appear: the only non-blocking send was refused before it
                // reached the host.
                Assert.DoesNotContain("Callback()", rig.Log);
            }
        }

        [Fact]
        public void RefusedReplyIsLoggedButNotCountedNorDumped()
        {
            using (var rig = new Rig())
            {
                var f = Open<formCE>(rig, "btnCE");
                // The host answers S6F11 with a nonzero byte, which the callback logs as
                // end_status 1.
                rig.Host.SetReply("S6F11", "<B 1>");
                int sent = Sent();
                Press(f, "btnNEvent");
                rig.WaitLog("  ! S6F11 send Callback() end_status = 1");
                // The sleep and DoEvents give any later work time to run, so the missing dump and
                // the unchanged count are checked after it.
                System.Threading.Thread.Sleep(200);
                Application.DoEvents();
                Assert.DoesNotContain("DshCeContent", rig.Log);
                Assert.Equal(sent, Sent());
            }
        }
    }
}
