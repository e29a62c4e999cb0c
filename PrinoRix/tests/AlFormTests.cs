/*
 * Tests the alarm form end to end. Each test creates a Rig, opens formAL (and in one case formCE)
 * through formMain's buttons, and sets its combo boxes or presses its buttons. It then waits for
 * text in the program log, for SECS messages in the host's log, or for values in the form's boxes.
 * Open, Ctl, Press, Choose, PressWhen, Rows and HostCount come from CeFormTests through the static
 * import. The S5F1 counter survives from one test to the next, so tests take Sent() as a baseline
 * before acting rather than expecting absolute counts.
 */
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Xunit;
using static PrinoRix.Tests.CeFormTests;

namespace PrinoRix.Tests
{
    /// <summary>formAL opened from formMain's AL button, driven through its own handlers, the host stand-in as peer.</summary>
    public class AlFormTests
    {
        /// <summary>The form's send count (a static that lives on from one opening of the form to the next).</summary>
        static int Sent() { return (int)typeof(formAL).GetField("s5f1_count", BindingFlags.NonPublic | BindingFlags.Static).GetValue(null); }

        /// <summary>
        /// Both the name box and the id box get the unlisted text with no selection, so neither
        /// lookup finds an alarm.
        /// </summary>
        [Fact]
        public void AnAlarmOrEventTypedThatIsNotListedIsRefused()
        {
            using (var rig = new Rig())
            {
                var al = Open<formAL>(rig, "btnAl");
                foreach (var cb in new[] { Ctl<ComboBox>(al, "cbId"), Ctl<ComboBox>(al, "cbAlid") })
                {
                    cb.SelectedIndex = -1;                                   // as typing over the list leaves it
                    cb.Text = "NoSuchAlarm";
                }
                Press(al, "btnName");
                // 4294967295 is 2^32−1, which is not any listed ALID, and the name step stops at
                // the refusal.
                rig.WaitLog("!! alid invalid\n id=4294967295");
                Press(al, "btnNAlarm");
                // EndsWith proves that the refusal was the last thing logged, so no send line
                // followed it.
                Assert.EndsWith("!! alid invalid\n", rig.Log);
                // formCE is opened in the same rig while formAL stays open, and it is checked the
                // same way with its own ceid message.
                var ce = Open<formCE>(rig, "btnCE");
                foreach (var cb in new[] { Ctl<ComboBox>(ce, "cbId"), Ctl<ComboBox>(ce, "cbCeid") })
                {
                    cb.SelectedIndex = -1;
                    cb.Text = "NoSuchEvent";
                }
                Press(ce, "btnName");
                rig.WaitLog("!! ceid invalid\n");
                Press(ce, "btnNEvent");
                Assert.EndsWith("!! ceid invalid\n", rig.Log);
            }
        }

        /// <summary>
        /// List lines print the index, the ALID right-aligned in five columns, then the name.
        /// Choosing a name fills txtAlcd and txtAltx without a button press; the box shows altx in
        /// quotes while the log prints it bare.
        /// </summary>
        [Fact]
        public void ListsTheAlarmsAndShowsNameAlcdAltxAndEvents()
        {
            using (var rig = new Rig())
            {
                var f = Open<formAL>(rig, "btnAl");
                Press(f, "btnGetList");
                rig.WaitLog("  0. =     1 AlarmTempOver");
                rig.WaitLog("  3. =   103 AlarmPressure_3_Low");
                Choose(f, "cbId", "AlarmPressure_1_Low");
                Assert.Equal("3", Ctl<TextBox>(f, "txtAlcd").Text);
                Assert.Equal("\"Pressure 1 low\"", Ctl<TextBox>(f, "txtAltx").Text);
                Press(f, "btnName");
                rig.WaitLog(" id=  101  name = AlarmPressure_1_Low");
                Press(f, "btnAlcd");
                rig.WaitLog("   alcd = 3");
                Press(f, "btnAltx");
                rig.WaitLog("   altx = Pressure 1 low");
                Press(f, "btnCeOn");
                rig.WaitLog("    ceon  =   200");
                Press(f, "btnCeOff");
                rig.WaitLog("    ceoff =   201");
            }
        }

        /// <summary>
        /// A non-blocking send logs the send first and the callback later, once the host's S5F2
        /// comes back.
        /// </summary>
        [Fact]
        public void OccurAndRecoverSendTheAlarmAndCallBack()
        {
            using (var rig = new Rig())
            {
                var f = Open<formAL>(rig, "btnAl");
                int sent = Sent();
                Press(f, "btnNAlarm");                                   // occurrence is the default
                rig.WaitLog("  send_s5f1() alid  = 1  AlarmTempOver\n    ei = 0");
                // The callback's alcd 132 is 0x84, the same byte that appears on the line.
                rig.WaitLog("  ! NotifyAlarmCallback() end_status = 0\n    alid = 1  AlarmTempOver\n    alcd = 132 altx = Temperature over");
                Assert.Contains("S5F1 W <L <B 0x84> <U4 1> <A \"Temperature over\">>", rig.HostWaitFor("S5F1"));
                Ctl<ComboBox>(f, "cbOccurRecovery").SelectedIndex = 0;  // recovery
                Press(f, "btnNAlarm");
                // Recovery logs alcd 4, which is 132 with the 0x80 bit cleared, and 0x04 goes on
                // the line.
                rig.WaitLog("    alcd = 4 altx = Temperature over");
                Assert.Contains("S5F1 W <L <B 0x04> <U4 1> <A \"Temperature over\">>", rig.HostWaitFor("S5F1"));
                // Two successful replies raise the box to the baseline plus 2. WaitUntil is needed
                // because the box changes only after each callback.
                rig.WaitUntil(() => Ctl<TextBox>(f, "txtS5F1Count").Text == (sent + 2).ToString(), "count box");
            }
        }

        /// <summary>
        /// With cbBlock at index 1 the form uses send_wait, and its whole result is logged as one
        /// block. AlarmPressure_2_Low is ALID 102, which goes out with ALCD 0x83.
        /// </summary>
        [Fact]
        public void BlockSendWaitsOnItsThreadAndCounts()
        {
            using (var rig = new Rig())
            {
                var f = Open<formAL>(rig, "btnAl");
                Ctl<ComboBox>(f, "cbBlock").SelectedIndex = 1;
                Choose(f, "cbAlid", "AlarmPressure_2_Low");
                int sent = Sent();
                Press(f, "btnNAlarm");
                rig.WaitLog("  S5F1 send_wait() alid=102  AlarmPressure_2_Low\n    alarm ON\n    ei = 0\n    alid = 102  AlarmPressure_2_Low");
                Assert.Contains("S5F1 W <L <B 0x83> <U4 102> <A \"Pressure 2 low\">>", rig.HostWaitFor("S5F1"));
                rig.WaitUntil(() => Ctl<TextBox>(f, "txtS5F1Count").Text == (sent + 1).ToString(), "count box");
            }
        }

        /// <summary>
        /// Checks that continuous sending walks the alarm list in order and that every send is
        /// counted.
        /// </summary>
        [Fact]
        public void ContinuousSendGoesOverTheAlarmsAndCountsEverySend()
        {
            using (var rig = new Rig())
            {
                var f = Open<formAL>(rig, "btnAl");
                PressWhen(f, "btnContS5F1", () => int.Parse(Ctl<TextBox>(f, "txtS5F1Count").Text) >= 5);       // stop after five replies
                Press(f, "btnContS5F1");
                // This waits until three things hold: the button shows its start caption again,
                // the host has received as many S5F1 as the box counts, and every S5F1 was
                // answered by an S5F2. Only then do the count and the sends agree exactly.
                rig.WaitUntil(() => Ctl<Button>(f, "btnContS5F1").Text == "連続送信開始" && HostCount(rig, "<- S5F1 ") == int.Parse(Ctl<TextBox>(f, "txtS5F1Count").Text)
                                    && HostCount(rig, "-> S5F2 ") == HostCount(rig, "<- S5F1 "), "count equal to the sends");
                // This captures the ALID of each S5F1 whose ALCD byte is 0x80 to 0x89. The first
                // five show the list order 1, 101, 102, 103 and then wrap back to 1.
                var ids = System.Text.RegularExpressions.Regex.Matches(rig.HostLog.ToString(), @"<- S5F1 W <L <B 0x8\d> <U4 (\d+)>")
                                .Cast<System.Text.RegularExpressions.Match>().Select(m => m.Groups[1].Value).Take(5);
                Assert.Equal(new[] { "1", "101", "102", "103", "1" }, ids);
            }
        }

        /// <summary>
        /// Disables AlarmPressure_3_Low (cbOnOff index 0 is OFF) and then opens the grid. Each row
        /// is read as pipe-joined cells: name, ALID, o or x for enabled, and so on.
        /// </summary>
        [Fact]
        public void GridListsEachAlarm()
        {
            using (var rig = new Rig())
            {
                var f = Open<formAL>(rig, "btnAl");
                Choose(f, "cbId", "AlarmPressure_3_Low");
                Ctl<ComboBox>(f, "cbOnOff").SelectedIndex = 0;
                Press(f, "btnSetEnable");
                Press(f, "btnShowDgv");
                formDgv g = null;
                // The grid is a separate top-level form, so it is found through
                // Application.OpenForms.
                rig.WaitUntil(() => (g = Application.OpenForms.OfType<formDgv>().FirstOrDefault()) != null, "grid");
                var dgv = g.get_dgv();
                var rows = Rows(dgv);
                Assert.Contains("AlarmTempOver|1|o|", rows[0]);
                Assert.Contains("|Temperature over", rows[0]);
                Assert.True(rows[3].Contains("AlarmPressure_3_Low|103|x|"), string.Join("\n", rows));
                g.Close();
                // The show-grid button is disabled while a grid is open and comes back only after
                // the grid closes.
                rig.WaitUntil(() => Ctl<Button>(f, "btnShowDgv").Enabled, "grid button again");
            }
        }

        /// <summary>
        /// With the target set to every ALID, the OFF setting reaches AlarmTempOver even though
        /// cbId named AlarmPressure_3_Low.
        /// </summary>
        [Fact]
        public void AllTargetSetsEveryAlarm()
        {
            using (var rig = new Rig())
            {
                var f = Open<formAL>(rig, "btnAl");
                Choose(f, "cbId", "AlarmPressure_3_Low");
                Choose(f, "cbTarget", "全ALID");
                Ctl<ComboBox>(f, "cbOnOff").SelectedIndex = 0;
                Press(f, "btnSetEnable");
                Choose(f, "cbId", "AlarmTempOver");
                Press(f, "btnGetEnabled");
                rig.WaitLog("----- aled get (on/off) -----\n** alid = 1 AlarmTempOver\n    OFF");
            }
        }

        /// <summary>
        /// A disabled alarm makes both send_s5f1 and send_wait return ei -5. Only the final send,
        /// made after re-enabling, reaches the host, and the failed non-blocking send produces no
        /// callback.
        /// </summary>
        [Fact]
        public void DisabledAlarmIsRefusedInBothModesUntilEnabledAgain()
        {
            using (var rig = new Rig())
            {
                var f = Open<formAL>(rig, "btnAl");
                Ctl<ComboBox>(f, "cbOnOff").SelectedIndex = 0;
                Press(f, "btnSetEnable");
                Press(f, "btnGetEnabled");
                rig.WaitLog("----- aled get (on/off) -----\n** alid = 1 AlarmTempOver\n    OFF");
                Press(f, "btnNAlarm");
                rig.WaitLog("  send_s5f1() alid  = 1  AlarmTempOver\n    ei = -5");
                Ctl<ComboBox>(f, "cbBlock").SelectedIndex = 1;
                Press(f, "btnNAlarm");
                rig.WaitLog("  S5F1 send_wait() alid=1  AlarmTempOver\n    alarm ON\n    ei = -5");
                Ctl<ComboBox>(f, "cbOnOff").SelectedIndex = 1;
                Press(f, "btnSetEnable");
                Press(f, "btnGetEnabled");
                rig.WaitLog("----- aled get (on/off) -----\n** alid = 1 AlarmTempOver\n    ON");
                Press(f, "btnNAlarm");
                rig.WaitLog("  S5F1 send_wait() alid=1  AlarmTempOver\n    alarm ON\n    ei = 0");
                Assert.Equal(1, HostCount(rig, "<- S5F1 "));
                Assert.DoesNotContain("Callback()", rig.Log);
            }
        }

        /// <summary>
        /// The host answers S5F1 with ACKC5 1, and the callback logs end_status 1.
        /// </summary>
        [Fact]
        public void RefusedReplyIsLoggedButNotCounted()
        {
            using (var rig = new Rig())
            {
                var f = Open<formAL>(rig, "btnAl");
                rig.Host.SetReply("S5F1", "<B 1>");
                int sent = Sent();
                Press(f, "btnNAlarm");
                rig.WaitLog("  ! NotifyAlarmCallback() end_status = 1");
                // The sleep and DoEvents let any queued UI work run, so the absence checks are not
                // passed only because they ran too early.
                System.Threading.Thread.Sleep(200);
                Application.DoEvents();
                Assert.DoesNotContain("    alid = 1  AlarmTempOver", rig.Log);
                Assert.Equal(sent, Sent());
            }
        }

        /// <summary>
        /// The test waits until DshWpInfo.wp_monitor refers to the new monitor before sending, so
        /// the alarm text has a target. The finally block closes the monitor even if a wait fails.
        /// </summary>
        [Fact]
        public void AlarmTextGoesToTheMonitorWindowWhenItIsOpen()
        {
            using (var rig = new Rig())
            {
                var f = Open<formAL>(rig, "btnAl");
                var mon = new formMonitor();
                try
                {
                    mon.Show(rig.Form);
                    rig.WaitUntil(() => DshWpInfo.wp_monitor == mon, "monitor");
                    Press(f, "btnNAlarm");
                    rig.WaitUntil(() => Ctl<Label>(mon, "lblAlarm").Text == "Temperature over", "alarm text on the monitor");
                }
                finally { mon.Close(); }
            }
        }
    }
}
