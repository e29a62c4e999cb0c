using System.Drawing;
using Xunit;

namespace PrinoRix.Tests
{
    public class MainWindowTests
    {
        [Fact]
        public void StartsWithProductInfoAndStartsTheEngine()
        {
            using (var rig = new Rig())
            {
                rig.WaitLog("SN : DshEngClass");
                rig.WaitLog("* engine start OK");
                rig.WaitUntil(() => rig.Ctl("lampHSMS").BackColor == Color.Lime, "HSMS lamp");
                Assert.True(rig.Ctl("grpForm").Enabled);
            }
        }
    }
}
