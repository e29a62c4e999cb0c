/*
 * Checks formLog, which formMain opens at start. Each line passed to OutLog goes to the log file,
 * and also to the text box and line counter unless display is switched off. The tests cover the
 * on/off switch, trimming of the box to its newest lines, and resetting the file only after a yes
 * answer. The engine is not started, so only lines the tests write themselves matter.
 */
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Xunit;
using static PrinoRix.Tests.CeFormTests;
using static PrinoRix.Tests.DebugFormTests;

namespace PrinoRix.Tests
{
    /// <summary>formLog, opened by formMain at start and fed by its log; its file is Eng4ClassDemo.log in DshEng4/bin.</summary>
    public class LogFormTests
    {
        [Fact]
        public void ShowsCountsAndWritesEveryLineUnlessSwitchedOff()
        {
            using (var rig = new Rig(startEngine: false))
            {
                // Exactly one formLog is open for the rig, so Single fails if a second one
                // appears.
                var f = Application.OpenForms.OfType<formLog>().Single();
                var box = Ctl<TextBox>(f, "txtLog");
                rig.Form.OutLog("first line");
                Assert.Contains("first line", box.Text);
                Assert.Contains(" first line\r\n", ReadShared("Eng4ClassDemo.log"));
                int count = int.Parse(Ctl<Label>(f, "labCount").Text);
                // With display off, a line still reaches the file but not the box, and labCount
                // does not move.
                Ctl<ComboBox>(f, "cbLogOnOff").SelectedIndex = 0;             // Off: the file only
                rig.Form.OutLog("second line");
                Assert.DoesNotContain("second line", box.Text);
                Assert.Contains(" second line\r\n", ReadShared("Eng4ClassDemo.log"));
                Assert.Equal(count.ToString(), Ctl<Label>(f, "labCount").Text);
                Ctl<ComboBox>(f, "cbLogOnOff").SelectedIndex = 1;
                rig.Form.OutLog("third line");
                // Index 1 switches display back on, and each shown line adds 1 to the count.
                Assert.Equal((count + 1).ToString(), Ctl<Label>(f, "labCount").Text);
                Press(f, "btnErase");
                Assert.Equal("", box.Text);
            }
        }

        [Fact]
        public void TrimShowsTheNewestLines()
        {
            using (var rig = new Rig(startEngine: false))
            {
                var f = Application.OpenForms.OfType<formLog>().Single();
                Press(f, "btnErase");
                for (int i = 1; i <= 3001; i++) rig.Form.OutLog("line " + i);
                string text = Ctl<TextBox>(f, "txtLog").Text;
                Assert.StartsWith("line 501\r\n", text);
                Assert.EndsWith("\r\nline 3001\r\n", text);
            }
        }

        [Fact]
        public void ResetOfTheLogFileOnlyAfterYes()
        {
            using (var rig = new Rig(startEngine: false))
            {
                var f = Application.OpenForms.OfType<formLog>().Single();
                rig.Form.OutLog("before reset");
                // The reply to the confirmation is queued before the press. A no leaves the file
                // as it was, and a yes empties it.
                Answer(false);
                Press(f, "btnResetFile");
                Assert.Contains("before reset", ReadShared("Eng4ClassDemo.log"));
                Answer(true);
                Press(f, "btnResetFile");
                Assert.Equal("", ReadShared("Eng4ClassDemo.log"));
                rig.Form.OutLog("after reset");
                // Writing to the file resumes right after a reset.
                Assert.Contains(" after reset\r\n", ReadShared("Eng4ClassDemo.log"));
                Assert.Contains("before reset", Ctl<TextBox>(f, "txtLog").Text);     // the screen keeps its lines
            }
        }
    }
}
