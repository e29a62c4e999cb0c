/*
 * Drives the recipe window, opened from the main window, and checks both the engine's log lines
 * and the messages the host receives. Recipes are allocated, stored and read through the form's
 * buttons. Each S15 request button sends a message whose reply the host is given in advance with
 * SetReply. The reply is dumped into the log from a callback, or from a blocking send when cbBlock
 * is at index 1. LiveRsp uses the engine's class trace to check that reply objects are disposed
 * after their dumps.
 */
using System.Linq;
using System.Windows.Forms;
using DshEngClass;
using Xunit;
using static PrinoRix.Tests.CeFormTests;
using static PrinoRix.Tests.DebugFormTests;

namespace PrinoRix.Tests
{
    /// <summary>formRCP opened from formMain's recipe button; the host stand-in answers its S15 primaries.</summary>
    public class RcpFormTests
    {
        static formRCP OpenWith(Rig rig, params string[] ids)
        {
            // Each id is allocated in order, so afterwards the combo shows the last one.
            var f = Open<formRCP>(rig, "btnRcp");
            foreach (var id in ids) Alloc(f, id);
            return f;
        }

        /// <summary>Sets the chosen recipe's body and second parameter value from the form.</summary>
        static void SetInfo(formRCP f, string id, string body, string value2)
        {
            // The id must be chosen first, because SetInfo stores the fields under whichever id
            // the combo shows when the button is pressed.
            Choose(f, "cbId", id);
            Ctl<TextBox>(f, "txtRcpBody").Text = body;
            Ctl<TextBox>(f, "txtParaV2").Text = value2;
            Press(f, "btnSetInfo");
        }

        /// <summary>
        /// The combo's items as strings, in the order the form lists them.
        /// </summary>
        static string[] Ids(formRCP f) { return Ctl<ComboBox>(f, "cbId").Items.Cast<string>().ToArray(); }

        /// <summary>
        /// Counts occurrences by splitting on the text. For example, a log holding the text twice
        /// splits into three parts, which gives 2.
        /// </summary>
        static int Count(Rig rig, string text) { return rig.Log.Split(new[] { text }, System.StringSplitOptions.None).Length - 1; }

        /// <summary>DshS15Rsp objects made and not yet disposed.</summary>
        static int LiveRsp()
        {
            // Steps through the class indexes until DshDebug names DshS15Rsp, so that class must
            // be among the traced ones.
            int i = 0, n = 0, d = 0, fin = 0;
            while (DshDebug.get_class_name(i) != "DshS15Rsp") i++;
            DshDebug.get_trace_count(i, ref n, ref d, ref fin);
            // Subtracting the disposed count from the made count gives the objects still alive.
            return n - d;
        }

        [Fact]
        public void AllocatesTheTypedIdAndRefusesACancelOrATakenId()
        {
            using (var rig = new Rig())
            {
                var f = OpenWith(rig, "RCP-A", "RCP-B");
                // Both allocations log ei = 0.
                Assert.Equal(2, Count(rig, "  rcp_class.alloc_id() ei = 0"));
                Assert.Equal("RCP-B", Ctl<ComboBox>(f, "cbId").Text);      // the new id is brought to the front
                Choose(f, "cbId", "RCP-A");
                // A null id is a cancelled box.
                Alloc(f, null);
                // The text alloc_id() still occurs only twice, so the cancel made no call.
                Assert.Equal(2, Count(rig, "alloc_id()"));
                Alloc(f, "RCP-B");
                // The taken id RCP-B logs -7.
                rig.WaitLog("  rcp_class.alloc_id() ei = -7");
                // The list stays at two entries and the combo's text stays RCP-B.
                Assert.Equal(new[] { "RCP-A", "RCP-B" }, Ids(f));
                Assert.Equal("RCP-B", Ctl<ComboBox>(f, "cbId").Text);
            }
        }

        [Fact]
        public void RecipeTheHostSendsIsListedAndReadByTheForm()
        {
            using (var rig = new Rig())
            {
                var f = OpenWith(rig, "RCP-A");
                // The host stores RCP-H with the single attribute A1. The S15F14 answer echoes the
                // id and attribute, with acknowledge 0 and no errors.
                Assert.Equal("S15F14 <L <A \"RCP-H\"> <L <L <A \"A1\"> <U4 1>>> <L <U1 0> <L>>>",
                    rig.HostSend("S15F13 W <L <U4 1> <BOOLEAN FALSE> <A \"RCP-H\"> <L <L <A \"A1\"> <U4 1>>> <A \"host body\">>"));
                // The host's request does not update the form's list; btnRefresh reloads it from
                // the engine.
                Assert.Equal(new[] { "RCP-A" }, Ids(f));
                Press(f, "btnRefresh");
                Assert.Equal(new[] { "RCP-A", "RCP-H" }, Ids(f));
                Press(f, "btnGetList");
                rig.WaitLog("     0. = RCP-A\n     1. = RCP-H\n");
                Choose(f, "cbId", "RCP-H");
                Press(f, "btnGetInfo");
                // The dump shows the id again as the name, the host's body, and A1's U4 value
                // written as text.
                rig.WaitLog("  rcp_class.get() ei=0\n----- Class DshRecipe - recipe_info() -----\n    id        = RCP-H\n    name      = RCP-H\n"
                    + "    rcpbody   = host body\n    state     = 0\n    attr_count= 1\n     0. attr name  = A1\n        attr value = 1\n");
            }
        }

        [Fact]
        public void SetInfoStoresBodyAndParametersOfEachRecipe()
        {
            using (var rig = new Rig())
            {
                var f = OpenWith(rig, "RCP-A", "RCP-B");
                // Each SetInfo stores the form's current parameter fields under the chosen id.
                SetInfo(f, "RCP-A", "body-A", "11");
                Ctl<TextBox>(f, "txtParaN1").Text = "press";        // the second recipe has only its own parameters
                SetInfo(f, "RCP-B", "body-B", "22");
                Assert.Equal(2, Count(rig, "  rcp_class.set()  ei=0"));
                Choose(f, "cbId", "RCP-A");
                Press(f, "btnGetInfo");
                Choose(f, "cbId", "RCP-B");
                Press(f, "btnGetInfo");
                // One template serves both dumps: {0} is the recipe letter, {1} the second value
                // and {2} the first parameter's name. The first value, 54321, is what the form
                // already holds, since the test never changes it. RCP-A keeps rcppara1 because
                // txtParaN1 changed only after its SetInfo.
                string dump = "  rcp_class.get() ei=0\n----- Class DshRecipe - recipe_info() -----\n    id        = RCP-{0}\n    name      = RCP-{0}\n"
                    + "    rcpbody   = body-{0}\n    state     = 0\n    attr_count= 2\n     0. attr name  = {2}\n        attr value = 54321\n"
                    + "     1. attr name  = rcppara2\n        attr value = {1}\n";
                rig.WaitLog(string.Format(dump, "A", "11", "rcppara1"));
                rig.WaitLog(string.Format(dump, "B", "22", "press"));
            }
        }

        [Fact]
        public void StateStaysOnTheFormUntilSetInfoStoresIt()
        {
            using (var rig = new Rig())
            {
                var f = OpenWith(rig, "RCP-A", "RCP-B");
                // Counts the S15 messages so far, so the end of the test can show that none went
                // to the host.
                int sent = HostCount(rig, "<- S15");
                Choose(f, "cbId", "RCP-B");
                Ctl<ComboBox>(f, "cbState").SelectedIndex = 2;          // SELECTING
                // SetState and GetState act on the form only: GetState reads 2 before anything is
                // stored.
                Press(f, "btnSetState");
                Press(f, "btnGetState");
                rig.WaitLog("    rcpid = RCP-B  state = 2\n");
                // SetInfo stores the form's state together with the rest. The body is the text the
                // body box already held, since the test never typed one.
                Press(f, "btnSetInfo");
                rig.WaitLog("    id        = RCP-B\n    name      = RCP-B\n    rcpbody   = rcpbody-A\n    state     = 2\n");
                Choose(f, "cbId", "RCP-A");
                // Loading RCP-A with GetInfo replaces the form's state with RCP-A's stored 0.
                Press(f, "btnGetInfo");
                Press(f, "btnGetState");
                rig.WaitLog("    rcpid = RCP-A  state = 0\n");
                Choose(f, "cbId", "RCP-B");
                Press(f, "btnGetInfo");
                Press(f, "btnGetState");
                // Loading RCP-B again brings back state 2. The log must end with that dump
                // followed by the GetState line, so both ran last and in this order.
                Assert.EndsWith("    state     = 2\n    attr_count= 2\n     0. attr name  = rcppara1\n        attr value = 54321\n"
                    + "     1. attr name  = rcppara2\n        attr value = 12345\n    rcpid = RCP-B  state = 2\n", rig.Log);
                Assert.Equal(sent, HostCount(rig, "<- S15"));
            }
        }

        [Fact]
        public void DeleteDropsTheChosenRecipeAndAnUnknownIdIsRefused()
        {
            using (var rig = new Rig())
            {
                var f = OpenWith(rig, "RCP-A", "RCP-B");
                Choose(f, "cbId", "RCP-A");
                // After the delete, the combo still shows RCP-A, and reading it logs -6.
                Press(f, "btnDelIno");
                Press(f, "btnGetInfo");
                rig.WaitLog("  rcp_class.get() ei=-6\n");
                // No recipe dump has been written at all.
                Assert.DoesNotContain("recipe_info()", rig.Log);
                // Refreshing reloads the ids from the engine, which leaves RCP-B, and RCP-B can
                // still be read.
                Press(f, "btnRefresh");
                Assert.Equal(new[] { "RCP-B" }, Ids(f));
                Press(f, "btnGetInfo");
                rig.WaitLog("  rcp_class.get() ei=0\n----- Class DshRecipe - recipe_info() -----\n    id        = RCP-B\n");
                Ctl<ComboBox>(f, "cbId").Text = "RCP-A";
                // RCP-A is typed in but unknown, so btnS15F13 cannot load it: it logs an error and
                // sends nothing to the host.
                Press(f, "btnS15F13");
                rig.WaitLog("  !! rcp RCP-A information not got\n");
                Assert.Equal(0, HostCount(rig, "<- S15F13"));
                Ctl<ComboBox>(f, "cbId").SelectedIndex = -1;                // as typing over the list leaves it
                Ctl<ComboBox>(f, "cbId").Text = "RCP-A";
                // With no item selected and only typed text, GetInfo logs 'rcpid invalid' instead
                // of the engine's -6.
                Press(f, "btnGetInfo");
                rig.WaitLog("!! rcpid invalid\n");
            }
        }

        [Fact]
        public void S15F3_CreateAndDeleteWithTheHostsAnswerDumped()
        {
            using (var rig = new Rig())
            {
                var f = OpenWith(rig, "RCP-A");
                // Taken before any request, so the final check can compare against it.
                int live = LiveRsp();
                rig.Host.SetReply("S15F3", "<L <U1 1> <L <L <U4 5> <A \"e5\">>>>");
                // In the default mode the reply is dumped from the callback. The request carries
                // RCP-A with the first cbS15F3 entry, sent as 0.
                Press(f, "btnS15F3");
                rig.WaitLog("  ! send_class send_s15f3 Callback() end_status = 0\n----- Class DshS15Rsp - S15F4 -----\n"
                    + "    rmack     = 1\n    err_count = 1\n      0. errcode = 5\n         errtext = e5\n");
                Assert.Equal(1, HostCount(rig, "<- S15F3 W <L <A \"RCP-A\"> <U1 0>>"));
                // Blocking mode logs send_wait instead of the callback, and the Delete entry goes
                // out as 1.
                Ctl<ComboBox>(f, "cbBlock").SelectedIndex = 1;
                Ctl<ComboBox>(f, "cbS15F3").SelectedIndex = 1;          // Delete
                rig.Host.SetReply("S15F3", "<L <U1 0> <L>>");
                Press(f, "btnS15F3");
                rig.WaitLog("  S15F3 send_wait(block mode) ei=0\n----- Class DshS15Rsp - S15F4 -----\n    rmack     = 0\n    err_count = 0\n");
                Assert.Equal(1, HostCount(rig, "<- S15F3 W <L <A \"RCP-A\"> <U1 1>>"));
                // WaitUntil pumps messages until the live count falls back to its start, so both
                // reply objects have been disposed.
                rig.WaitUntil(() => LiveRsp() == live, "both replies disposed");
            }
        }

        [Fact]
        public void S15F5_SendsTheNewNameAndDumpsTheAnswer()
        {
            using (var rig = new Rig())
            {
                var f = OpenWith(rig, "RCP-A");
                // The new name is trimmed before sending, so the host sees RCP-N without spaces.
                Ctl<TextBox>(f, "txtNewRcp").Text = " RCP-N ";
                rig.Host.SetReply("S15F5", "<L <U1 4> <L <L <U4 6> <A \"taken\">>>>");
                // Rmack 4 and the error pair are dumped as received.
                Press(f, "btnS15F5");
                rig.WaitLog("  ! send_class send_s15f5 Callback() end_status = 0\n----- Class DshS15Rsp - S15F6 -----\n"
                    + "    rmack     = 4\n    err_count = 1\n      0. errcode = 6\n         errtext = taken\n");
                Ctl<ComboBox>(f, "cbBlock").SelectedIndex = 1;
                rig.Host.SetReply("S15F5", "<L <U1 0> <L>>");
                // The blocking send dumps the same layout; both requests carry the same two names,
                // hence a count of 2.
                Press(f, "btnS15F5");
                rig.WaitLog("\n----- Class DshS15Rsp - S15F6 -----\n    rmack     = 0\n    err_count = 0\n");
                Assert.Equal(2, HostCount(rig, "<- S15F5 W <L <A \"RCP-A\"> <A \"RCP-N\">>"));
            }
        }

        [Fact]
        public void S15F7_DumpsTheSpaceAndNothingForAnAnswerOfAnotherLayout()
        {
            using (var rig = new Rig())
            {
                var f = OpenWith(rig, "RCP-A");
                Press(f, "btnS15F7");                                   // the host's own answer: <B 0x00>
                // That bare byte is not the list the reply layout needs, so the callback reports
                // end_status -1 and dumps nothing.
                rig.WaitLog("  ! send_class.send_s15f7 Callback() end_status = -1\n");
                Assert.Equal("-> S15F8 <B 0x00>", rig.HostLog.ToString().Split('\n').Single(l => l.StartsWith("-> S15F8")).Trim());
                // A list answer dumps rmspace, rmack and the errors, then rmspace once more.
                rig.Host.SetReply("S15F7", "<L <U4 777> <L <U1 0> <L>>>");
                Press(f, "btnS15F7");
                rig.WaitLog("  ! send_class.send_s15f7 Callback() end_status = 0\n----- Class DshS15Rsp - S15F8 -----\n"
                    + "    rmspace   = 777\n    rmack     = 0\n    err_count = 0\n    rmspace   = 777");
                // A single S15F8 heading shows the refused answer added no dump.
                Assert.Equal(1, Count(rig, "S15F8 -----"));
                Ctl<ComboBox>(f, "cbBlock").SelectedIndex = 1;
                rig.Host.SetReply("S15F7", "<L <U4 888> <L <U1 1> <L>>>");
                Press(f, "btnS15F7");
                rig.WaitLog("----- Class DshS15Rsp - S15F8 -----\n    rmspace   = 888\n    rmack     = 1\n    err_count = 0\n    rmspace   = 888");
                // The host received three requests, the refused one included.
                Assert.Equal(3, HostCount(rig, "<- S15F7 W <A \"RCP-A\">"));
            }
        }

        [Fact]
        public void S15F9_DumpsTheRecipeStatusAndVersion()
        {
            using (var rig = new Rig())
            {
                var f = OpenWith(rig, "RCP-A");
                rig.Host.SetReply("S15F9", "<L <U1 3> <A \"v1.2\"> <L <U1 0> <L>>>");
                // The callback logs an upara line before dumping rcpstate and rcpver.
                Press(f, "btnS15F9");
                rig.WaitLog("  ! send_class.send_s15f9 Callback() end_status = 0\n    upara = 1509\n----- Class DshS15Rsp - S15F10 -----\n"
                    + "    rcpstate  = 3\n    rcpver    = v1.2\n    rmack     = 0\n    err_count = 0\n");
                Ctl<ComboBox>(f, "cbBlock").SelectedIndex = 1;
                rig.Host.SetReply("S15F9", "<L <U1 1> <A \"v2\"> <L <U1 0> <L>>>");
                // The blocking send dumps the second answer; both requests name RCP-A.
                Press(f, "btnS15F9");
                rig.WaitLog("----- Class DshS15Rsp - S15F10 -----\n    rcpstate  = 1\n    rcpver    = v2\n");
                Assert.Equal(2, HostCount(rig, "<- S15F9 W <A \"RCP-A\">"));
            }
        }

        [Fact]
        public void S15F13_SendsTheStoredRecipeOfTheChosenId()
        {
            using (var rig = new Rig())
            {
                var f = OpenWith(rig, "RCP-A", "RCP-B");
                // Each recipe gets its own body and second value, so the outgoing message shows
                // which stored recipe was sent.
                SetInfo(f, "RCP-A", "body-A", "11");
                SetInfo(f, "RCP-B", "body-B", "22");
                Choose(f, "cbId", "RCP-A");
                rig.Host.SetReply("S15F13", "<L <A \"RCP-A\"> <L> <L <U1 2> <L <L <U4 3> <A \"bad\">>>>>");
                Press(f, "btnS15F13");
                rig.WaitLog("  ! send_class send_s15f13 Callback() end_status = 0\n    upara = 1513\n----- Class DshS15Rsp - S15F14 -----\n"
                    + "    rmack     = 2\n    err_count = 1\n      0. errcode = 3\n         errtext = bad\n");
                // HostCount takes a pattern here: the U4 item is matched with \d+ because the test
                // does not fix its value. Parameter values go out as text, 54321 included.
                Assert.Equal(1, HostCount(rig, "<- S15F13 W <L <U4 \\d+> <BOOLEAN FALSE> <A \"RCP-A\"> <L <L <A \"rcppara1\"> <A \"54321\">> <L <A \"rcppara2\"> <A \"11\">>> <A \"body-A\">>"));
                Ctl<ComboBox>(f, "cbBlock").SelectedIndex = 1;
                Choose(f, "cbId", "RCP-B");
                rig.Host.SetReply("S15F13", "<L <A \"RCP-B\"> <L> <L <U1 0> <L>>>");
                // After switching to RCP-B in blocking mode, RCP-B's own stored body and value are
                // sent.
                Press(f, "btnS15F13");
                rig.WaitLog("  S15F13 send_wait(block mode) ei=0\n----- Class DshS15Rsp - S15F14 -----\n    rmack     = 0\n    err_count = 0\n");
                Assert.Equal(1, HostCount(rig, "<- S15F13 W <L <U4 \\d+> <BOOLEAN FALSE> <A \"RCP-B\"> <L <L <A \"rcppara1\"> <A \"54321\">> <L <A \"rcppara2\"> <A \"22\">>> <A \"body-B\">>"));
            }
        }

        [Fact]
        public void S15F17_SendsTheSecCodeAndDumpsTheRetrievedRecipe()
        {
            using (var rig = new Rig())
            {
                var f = OpenWith(rig, "RCP-A");
                // The code 3 goes out as a U1 after the id.
                Ctl<TextBox>(f, "txtSecCode").Text = "3";
                rig.Host.SetReply("S15F17", "<L <L <A \"SEC\"> <L <L <A \"p\"> <U4 9>>>> <A \"bodyX\"> <L <L <A \"S2\"> <L>>> <L <U1 0> <L>>>");
                Press(f, "btnS15F17");
                // The section name, its attributes, the body and the further section names are all
                // dumped before rmack and the errors.
                rig.WaitLog("  ! send_class.send_s15f17() end_status = 0\n----- Class DshRcpS15F18Rsp -----\n    RCPSECNM   = SEC\n"
                    + "        attr count = 1\n          0. attr name  = p\n             attr value = 9\n    rcpbody    = bodyX\n"
                    + "    secnm count= 1\n      0. secnm = S2\n        attr count = 0\n    rmack     = 0\n    err_count = 0\n");
                Assert.Equal(1, HostCount(rig, "<- S15F17 W <L <A \"RCP-A\"> <U1 3>>"));
                Ctl<ComboBox>(f, "cbBlock").SelectedIndex = 1;
                rig.Host.SetReply("S15F17", "<L <L> <A \"\"> <L> <L <U1 1> <L <L <U4 4> <A \"no\">>>>>");
                Press(f, "btnS15F17");
                // An empty section list is dumped as '(none)', and an empty body leaves nothing
                // after '='.
                rig.WaitLog("----- Class DshRcpS15F18Rsp -----\n    RCPSECNM   = (none)\n    rcpbody    = \n    secnm count= 0\n"
                    + "    rmack     = 1\n    err_count = 1\n      0. errcode = 4\n         errtext = no\n");
                // a code that does not fit RCPSECCODE (U1) is refused, not sent cut down
                Ctl<ComboBox>(f, "cbBlock").SelectedIndex = 0;
                // 300 lies outside the U1 range of 0 to 255.
                Ctl<TextBox>(f, "txtSecCode").Text = "300";
                Press(f, "btnS15F17");
                // The send fails with ei -1 before reaching the host, so the host still counts two
                // requests.
                rig.WaitLog("  send_class.send_s15f17() ei = -1\n");
                Assert.Equal(2, HostCount(rig, "<- S15F17 "));
            }
        }
    }
}
