/*
 * Runs formLIMIT through the LimitForm wrapper, which opens the form from the main window, fills
 * its boxes and presses its buttons the way a user would. Each press returns only the log text
 * that the click added, so an assertion cannot match lines left by an earlier step. The tests set,
 * read back and delete the limits of one variable. They also check that the limit event monitor
 * logs a crossing only while it is enabled, and which counts and rows a set refuses or leaves out.
 * Each test deletes its limits in a finally block so a failed assertion does not leave them for
 * the next test.
 */
using System;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using Xunit;

namespace PrinoRix.Tests
{
    /// <summary>formLIMIT opened from formMain's LIMIT button: the limits of a variable and the limit event monitor.</summary>
    public class LimitFormTests
    {
        /// <summary>
        /// Holds one formLIMIT and the Rig whose log its presses are measured against.
        /// </summary>
        sealed class LimitForm
        {
            public readonly Form F;
            readonly Rig rig;

            public LimitForm(Rig rig)
            {
                this.rig = rig;
                rig.Click("btnLimit");
                // Clicking btnLimit opens the form, and the wrapper keeps the last open form with
                // the type name formLIMIT.
                F = Application.OpenForms.Cast<Form>().Last(f => f.GetType().Name == "formLIMIT");
            }

            public void Select(string name)
            {
                var cb = (ComboBox)Rig.Field<Control>(F, "cbId");
                // A name not in the list gives IndexOf -1, which clears the selection instead of
                // throwing.
                cb.SelectedIndex = cb.Items.IndexOf(name);
            }

            /// <summary>Types the count and the rows (limit id, lower, upper) as a user does.</summary>
            public void Type(string count, params string[][] rows)
            {
                // The count goes in first. Row boxes past rows.Length keep their earlier text, so
                // Type("0") still leaves the row typed by the previous call.
                Rig.Field<Control>(F, "cbCount").Text = count;
                for (int i = 0; i < rows.Length; i++)
                {
                    Rig.Field<TextBox[]>(F, "txtIdList")[i].Text = rows[i][0];
                    Rig.Field<TextBox[]>(F, "txtLowList")[i].Text = rows[i][1];
                    Rig.Field<TextBox[]>(F, "txtUppList")[i].Text = rows[i][2];
                }
            }

            public string Press(string button)
            {
                // Remembers how long the log is before the click, so only the text the click
                // appended is returned.
                int n = rig.Log.Length;
                ((Button)Rig.Field<Control>(F, button)).PerformClick();
                return rig.Log.Substring(n);
            }

            public string Box(string list, int row) { return Rig.Field<TextBox[]>(F, list)[row].Text; }
        }

        /// <summary>
        /// Lets a row be written as R("1", "-100", "100") inside the params array of Type.
        /// </summary>
        static string[] R(params string[] cells) { return cells; }

        [Fact]
        public void LimitsAreSetShownReadBackAndDeleted()
        {
            using (var rig = new Rig())
            {
                var lim = new LimitForm(rig);
                // The list in the log counts from zero, so the second row, limit id 2, shows as
                // "1. limit id = 2".
                try
                {
                    lim.Select("Int2Test");
                    lim.Type("2", R("1", "-100", "100"), R("2", "-500", "500"));
                    string set = lim.Press("btnSetVLimit");
                    Assert.Contains(" obj_info.set() ei = 0", set);
                    Assert.Contains("limitid count  = 2", set);
                    Assert.Contains("1. limit id = 2", set);

                    // Switching to another variable and back makes the form reload the stored
                    // limits, so the count and the second row must read back as 2, -500 and 500.
                    lim.Select("Int4Test");
                    lim.Select("Int2Test");
                    Assert.Equal("2", Rig.Field<Control>(lim.F, "cbCount").Text);
                    Assert.Equal(new[] { "2", "-500", "500" }, new[] { lim.Box("txtIdList", 1), lim.Box("txtLowList", 1), lim.Box("txtUppList", 1) });

                    // The read-back must show upperdb 500, the second row's upper, and lowerdb
                    // -100, the first row's lower.
                    string got = lim.Press("btnGetVLimt");
                    Assert.Contains("ojb_info.get() ei = 0", got);
                    Assert.Contains("upperdb  = 500", got);
                    Assert.Contains("lowerdb  = -100", got);

                    Assert.Contains("obj_info.delete() ei = 0", lim.Press("btnDeVLimit"));
                    // After the delete, a get must fail, and it must print no class information
                    // block.
                    got = lim.Press("btnGetVLimt");
                    Assert.DoesNotContain("ojb_info.get() ei = 0", got);
                    Assert.DoesNotContain("DshLimit Class Information", got);
                }
                finally { lim.Press("btnDeVLimit"); }
            }
        }

        [Fact]
        public void TheMonitorLogsAValueCrossingALimitOnlyWhileItRuns()
        {
            using (var rig = new Rig())
            {
                var lim = new LimitForm(rig);
                try
                {
                    lim.Select("Int4Test");
                    lim.Type("1", R("1", "-100", "100"));
                    Assert.Contains(" obj_info.set() ei = 0", lim.Press("btnSetVLimit"));
                    lim.Press("btnEnable");
                    // While the monitor runs, btnEnable is greyed out, and btnDisable turns it
                    // back on.
                    Assert.False(Rig.Field<Control>(lim.F, "btnEnable").Enabled);

                    // Values are set through a separate formEC, so each crossing is caused by a
                    // normal set and not by the limit form.
                    var ec = new VarForm(rig, "btnEc", "formEC");
                    ec.Select("Int4Test");
                    ec.Set("50");
                    // Setting 50 stays inside -100..100 and logs no event. 200 crosses the upper
                    // limit and is logged with direction 0, and -600 crosses the lower one with
                    // direction 1.
                    ec.Set("200");
                    rig.WaitLog("value=200 direction=0");
                    Assert.Contains("!!!!! Limit Event received vid=Int4Test(1027)", rig.Log);
                    ec.Set("-600");
                    rig.WaitLog("value=-600 direction=1");

                    lim.Press("btnDisable");
                    Assert.True(Rig.Field<Control>(lim.F, "btnEnable").Enabled);
                    ec.Set("300");
                    var until = DateTime.Now.AddMilliseconds(500);
                    // Pumps the message loop for half a second so that any late event line would
                    // have reached the log before the check.
                    while (DateTime.Now < until) { Application.DoEvents(); Thread.Sleep(10); }
                    Assert.DoesNotContain("value=300", rig.Log);
                    // Only the crossings at 200 and -600 count, so the total is exactly 2.
                    Assert.Equal(2, rig.Log.Split('\n').Count(l => l.Contains("Limit Event received")));
                }
                finally
                {
                    // Stops the monitor directly through the library, in case the test failed
                    // before btnDisable was pressed.
                    DshEngClass.DshLimit.stop_event_monitor();
                    lim.Press("btnDeVLimit");
                }
            }
        }

        [Fact]
        public void ACountOutsideOneToThreeIsRefusedAndAnUpperBelowItsLowerIsLeftOut()
        {
            using (var rig = new Rig())
            {
                var lim = new LimitForm(rig);
                try
                {
                    lim.Select("Int4Test");
                    lim.Type("4", R("1", "-1", "1"));
                    Assert.Contains("!! set error", lim.Press("btnSetVLimit"));
                    // A count of 4 or 0 is refused, and so is a row with an empty limit id.
                    lim.Type("0");
                    Assert.Contains("!! set error", lim.Press("btnSetVLimit"));
                    lim.Type("1", R("", "-1", "1"));                              // an empty limit id box
                    Assert.Contains("!! set error", lim.Press("btnSetVLimit"));

                    lim.Type("2", R("1", "-10", "10"), R("2", "50", "5"));
                    // The second row has upper 5 below lower 50, so it is dropped. The set still
                    // succeeds with only limit id 1.
                    string set = lim.Press("btnSetVLimit");
                    Assert.Contains("limitid count  = 1", set);
                    Assert.DoesNotContain("limit id = 2", set);
                }
                finally { lim.Press("btnDeVLimit"); }
            }
        }
    }
}
