/*
 * Tests formFPP, opened by formMain's FPP button, which allocates process program ids through an
 * input box, fills them from its text boxes, and exchanges them with the host as S7F23 and S7F25.
 * Most tests start from OpenWithPrograms, which stores two programs with different values. They
 * then check the form log, the host log and the host's own replies. Expected dumps include values
 * the tests never type, such as softrev rev-11.1 and the ccode_1 and ccode_2 parameters, which
 * come from the form's fields.
 */
using System.Linq;
using System.Windows.Forms;
using Xunit;
using static PrinoRix.Tests.CeFormTests;
using static PrinoRix.Tests.DebugFormTests;

namespace PrinoRix.Tests
{
    /// <summary>formFPP opened from formMain's FPP button; its programs are the ones the host's S7F23 writes.</summary>
    public class FppFormTests
    {
        /// <summary>
        /// A host-sent S7F23 for program FPP-H with model MDL-H and rev REV-H, holding one ccode C1
        /// with U4 parameters 1 and 2.
        /// </summary>
        const string S7F23 = "S7F23 W <L <A \"FPP-H\"> <A \"MDL-H\"> <A \"REV-H\"> <L <L <A \"C1\"> <L <U4 1> <U4 2>>>>>";

        /// <summary>The form with FPP-A (mdln M-A, CCODE-1's I4 -7) and FPP-B (mdln M-B, CCODE-2's U4 9) set from its fields.</summary>
        static formFPP OpenWithPrograms(Rig rig)
        {
            var f = Open<formFPP>(rig, "btnFpp");
            // Each Alloc arms the input box before pressing btnAlloc.
            Alloc(f, "FPP-A");
            Alloc(f, "FPP-B");
            Choose(f, "cbId", "FPP-A");
            Ctl<TextBox>(f, "txtMdln").Text = "M-A";
            // txtPpara_1_2 is the second parameter of ccode_1, sent as I4, so -7 is accepted.
            Ctl<TextBox>(f, "txtPpara_1_2").Text = "-7";
            Press(f, "btnSetInfo");
            Choose(f, "cbId", "FPP-B");
            Ctl<TextBox>(f, "txtMdln").Text = "M-B";
            Ctl<TextBox>(f, "txtPpara_1_2").Text = "100";
            // txtPpara_2_3 is the third parameter of ccode_2, sent as U4.
            Ctl<TextBox>(f, "txtPpara_2_3").Text = "9";
            Press(f, "btnSetInfo");
            // Whole lines are compared, so both sets must have logged ei=0 before the form is
            // returned.
            rig.WaitUntil(() => rig.Log.Split('\n').Count(l => l == "  fpp_class.set()  ei=0") == 2, "two programs set");
            return f;
        }

        /// <summary>
        /// FPP-A as stored: the typed M-A and -7 alongside the form's unchanged field values.
        /// </summary>
        const string DumpA = "----- Class DshFPP - FPP_info() -----\n    id         = FPP-A\n    name       = FPP-A\n    mdln       = M-A\n    softrev    = rev-11.1\n"
            + "    state      = 0\n    ccode_count= 2\n     0. ccode  = ccode_1\n      para_count = 2\n        0. ppara = ABCDEFG\n        1. ppara = -7\n"
            + "     1. ccode  = ccode_2\n      para_count = 3\n        0. ppara = para-2-1\n        1. ppara = para-2-2\n        2. ppara = 2000\n";

        [Fact]
        public void AllocatesAndListsIdsButNotACancelledOrTakenOne()
        {
            using (var rig = new Rig())
            {
                var f = Open<formFPP>(rig, "btnFpp");
                Press(f, "btnGetList");
                // Before any allocation, the list reports that no id exists.
                rig.WaitLog("----- ID List ------\n   No ID available\n");
                Alloc(f, "FPP-A");
                Alloc(f, "FPP-B");
                // A null id cancels the box and allocates nothing. The repeated FPP-A is refused
                // with ei -7, so exactly two allocations succeed.
                Alloc(f, null);
                Alloc(f, "FPP-A");
                rig.WaitLog("  fpp_class.alloc_id() ei = -7");
                Assert.Equal(2, rig.Log.Split('\n').Count(l => l == "  fpp_class.alloc_id() ei = 0"));
                Press(f, "btnGetList");
                rig.WaitLog("----- ID List ------\n     0. = FPP-A\n     1. = FPP-B\n");
            }
        }

        [Fact]
        public void SetInfoCopiesTheFieldsAndGetReadsEachProgramBack()
        {
            using (var rig = new Rig())
            {
                var f = OpenWithPrograms(rig);
                Choose(f, "cbId", "FPP-A");
                Press(f, "btnGetInfo");
                rig.WaitLog("  fpp_class.get() ei=0\n" + DumpA);
                Choose(f, "cbId", "FPP-B");
                Press(f, "btnGetInfo");
                rig.WaitLog("  fpp_class.get() ei=0\n----- Class DshFPP - FPP_info() -----\n    id         = FPP-B\n    name       = FPP-B\n    mdln       = M-B\n");
                // FPP-B keeps its own values, 100 and 9, showing that each program stores its own
                // copy of the fields.
                rig.WaitLog("        1. ppara = 100\n     1. ccode  = ccode_2\n      para_count = 3\n        0. ppara = para-2-1\n        1. ppara = para-2-2\n        2. ppara = 9\n");
            }
        }

        [Fact]
        public void SetInfoRefusesAParameterThatDoesNotFitItsFormat()
        {
            using (var rig = new Rig())
            {
                var f = OpenWithPrograms(rig);
                Choose(f, "cbId", "FPP-A");
                // M-X is typed as well, but the bad parameter makes the set fail, so FPP-A keeps
                // M-A. "x" is not a number, and -1 does not fit the U4 field.
                Ctl<TextBox>(f, "txtMdln").Text = "M-X";
                Ctl<TextBox>(f, "txtPpara_1_2").Text = "x";
                Press(f, "btnSetInfo");
                rig.WaitLog("  !! ppara format error : x\n");
                Ctl<TextBox>(f, "txtPpara_1_2").Text = "1";
                Ctl<TextBox>(f, "txtPpara_2_3").Text = "-1";
                Press(f, "btnSetInfo");
                rig.WaitLog("  !! ppara format error : -1\n");
                // Only the two sets from OpenWithPrograms succeeded.
                Assert.Equal(2, rig.Log.Split('\n').Count(l => l == "  fpp_class.set()  ei=0"));
                Press(f, "btnGetInfo");
                rig.WaitLog("  fpp_class.get() ei=0\n" + DumpA);
            }
        }

        [Fact]
        public void StateIsSetOnTheLoadedProgramAndGetInfoLoadsTheOthersState()
        {
            using (var rig = new Rig())
            {
                var f = OpenWithPrograms(rig);
                // OpenWithPrograms ended on FPP-B, so state 5 goes to FPP-B. The btnSetInfo after
                // it stores FPP-B with that state.
                Ctl<TextBox>(f, "txtState").Text = "5";
                Press(f, "btnSetState");
                Press(f, "btnGetState");
                rig.WaitLog(" state = 5\n");
                Press(f, "btnSetInfo");
                Choose(f, "cbId", "FPP-A");
                Press(f, "btnGetInfo");
                Press(f, "btnGetState");
                rig.WaitLog(" state = 5\n  fpp_class.set()  ei=0\n");
                rig.WaitLog("    id         = FPP-A\n    name       = FPP-A\n    mdln       = M-A\n    softrev    = rev-11.1\n    state      = 0\n");
                // EndsWith makes sure the latest state line is FPP-A's 0 and not the earlier 5.
                rig.WaitUntil(() => rig.Log.EndsWith(" state = 0\n"), "FPP-A's state");
                Choose(f, "cbId", "FPP-B");
                Press(f, "btnGetInfo");
                rig.WaitLog("    id         = FPP-B\n    name       = FPP-B\n    mdln       = M-B\n    softrev    = rev-11.1\n    state      = 5\n");
            }
        }

        [Fact]
        public void DeleteRemovesTheProgramForTheHostTooAndAnUnknownIdIsNotSent()
        {
            using (var rig = new Rig())
            {
                var f = OpenWithPrograms(rig);
                Choose(f, "cbId", "FPP-A");
                Press(f, "btnDelIno");
                rig.WaitLog("  fpp_class.delete() ei=0");
                Assert.Equal(new[] { "FPP-B" }, Ctl<ComboBox>(f, "cbId").Items.Cast<string>());
                // The host now gets an empty list for FPP-A, while FPP-B comes back with its
                // stored values and types.
                Assert.Equal("S7F26 <L>", rig.HostSend("S7F25 W <A \"FPP-A\">"));
                Assert.Equal("S7F26 <L <A \"FPP-B\"> <A \"M-B\"> <A \"rev-11.1\"> <L <L <A \"ccode_1\"> <L <A \"ABCDEFG\"> <I4 100>>> <L <A \"ccode_2\"> <L <A \"para-2-1\"> <A \"para-2-2\"> <U4 9>>>>>",
                             rig.HostSend("S7F25 W <A \"FPP-B\">"));
                // The deleted id is typed into the combo text. Both send buttons log not found,
                // and neither S7F23 nor S7F25 reaches the host.
                Ctl<ComboBox>(f, "cbId").Text = "FPP-A";
                Press(f, "btnS7F23");
                rig.WaitLog("  ?? FPP-A not found\n");
                Press(f, "btnS7F25");
                rig.WaitLog("  ?? FPP-A not found\n  ?? FPP-A not found\n");
                Assert.Equal(0, HostCount(rig, "<- S7F2[35]"));
            }
        }

        [Fact]
        public void RefreshListsTheProgramTheHostSentAndGetReadsIt()
        {
            using (var rig = new Rig())
            {
                var f = Open<formFPP>(rig, "btnFpp");
                // The program reaches the engine from the host, and the refresh puts its id in the
                // list.
                rig.HostSend(S7F23);
                Press(f, "btnRefresh");
                Assert.Equal(new[] { "FPP-H" }, Ctl<ComboBox>(f, "cbId").Items.Cast<string>());
                Press(f, "btnGetInfo");
                rig.WaitLog("  fpp_class.get() ei=0\n----- Class DshFPP - FPP_info() -----\n    id         = FPP-H\n    name       = FPP-H\n    mdln       = MDL-H\n    softrev    = REV-H\n"
                    + "    state      = 0\n    ccode_count= 1\n     0. ccode  = C1\n      para_count = 2\n        0. ppara = 1\n        1. ppara = 2\n");
            }
        }

        [Fact]
        public void S7F23SendsTheStoredProgramAndLogsTheAckInBothModes()
        {
            using (var rig = new Rig())
            {
                var f = OpenWithPrograms(rig);
                Choose(f, "cbId", "FPP-A");
                // The typed model is not stored, so the S7F23 still carries M-A: the send uses the
                // stored program, not the fields.
                Ctl<TextBox>(f, "txtMdln").Text = "not set";
                Press(f, "btnS7F23");
                rig.WaitLog("  s7f23_class.send() ei = 0");
                rig.WaitLog("  ! send s7f23 Callback() end_status = 0\n     ackc7 = 0\n");
                Assert.Equal(1, HostCount(rig, "<- S7F23 W <L <A \"FPP-A\"> <A \"M-A\"> <A \"rev-11.1\"> <L <L <A \"ccode_1\"> <L <A \"ABCDEFG\"> <I4 -7>>> "
                    + "<L <A \"ccode_2\"> <L <A \"para-2-1\"> <A \"para-2-2\"> <U4 2000>>>>>"));
                // A reply byte of 4 is logged as ackc7 4.
                rig.Host.SetReply("S7F23", "<B 4>");
                Choose(f, "cbId", "FPP-B");
                Press(f, "btnS7F23");
                rig.WaitLog("  ! send s7f23 Callback() end_status = 0\n     ackc7 = 4\n");
                // cbBlock index 1 sends the same program through send_wait, giving two FPP-B sends
                // in all.
                Ctl<ComboBox>(f, "cbBlock").SelectedIndex = 1;
                Press(f, "btnS7F23");
                rig.WaitLog("  S7F23 send_wait(block mode) ei=0");
                Assert.Equal(2, HostCount(rig, "<- S7F23 W <L <A \"FPP-B\"> <A \"M-B\"> "));
            }
        }

        [Fact]
        public void S7F25DumpsTheHostsProgramInBothModesAndNothingWhenTheHostHasNone()
        {
            using (var rig = new Rig())
            {
                var f = OpenWithPrograms(rig);
                // The canned reply always names FPP-B with HOST-M, so the dumps show the reply's
                // contents whatever id was asked for.
                rig.Host.SetReply("S7F25", "<L <A \"FPP-B\"> <A \"HOST-M\"> <A \"HOST-R\"> <L <L <A \"HC\"> <L <U2 3>>>>>");
                Choose(f, "cbId", "FPP-B");
                Press(f, "btnS7F25");
                rig.WaitLog("  s7f25_class.send() ei = 0");
                rig.WaitLog("  ! s7f25_send callback() end_status = 0\n----- Class DshFPP - FPP_info() -----\n    id         = FPP-B\n    name       = FPP-B\n    mdln       = HOST-M\n"
                    + "    softrev    = HOST-R\n    state      = 0\n    ccode_count= 1\n     0. ccode  = HC\n      para_count = 1\n        0. ppara = 3\n");
                Assert.Equal(1, HostCount(rig, "<- S7F25 W <A \"FPP-B\">"));
                Ctl<ComboBox>(f, "cbBlock").SelectedIndex = 1;
                Choose(f, "cbId", "FPP-A");
                Press(f, "btnS7F25");
                rig.WaitLog("  S7F25 send_wait(block mode) ei=0\n----- Class DshFPP - FPP_info() -----\n    id         = FPP-B\n    name       = FPP-B\n    mdln       = HOST-M\n");
                Assert.Equal(1, HostCount(rig, "<- S7F25 W <A \"FPP-A\">"));
                // An empty list reply gives -6 in both modes and no dump, so HOST-M appears only
                // in the two earlier dumps.
                rig.Host.SetReply("S7F25", "<L>");
                Press(f, "btnS7F25");
                rig.WaitLog("  S7F25 send_wait(block mode) ei=-6\n");
                Ctl<ComboBox>(f, "cbBlock").SelectedIndex = 0;
                Press(f, "btnS7F25");
                rig.WaitLog("  ! s7f25_send callback() end_status = -6\n");
                Assert.Equal(2, rig.Log.Split('\n').Count(l => l == "    mdln       = HOST-M"));
            }
        }
    }
}
