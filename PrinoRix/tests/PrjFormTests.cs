/*
 * Drives the process-job window, opened from the main window, through its buttons and checks what
 * the engine writes to the main window's log. OpenWithJobs first sends the host's recipe and
 * allocates two carriers, because SetInfo refuses a job until a recipe and carriers are known.
 * Each test runs inside its own Rig, which the using block disposes. Jobs the host creates with
 * S16F11 or deletes with S16F17 are read back through the same form, so form and host work on one
 * job store.
 */
using System.Linq;
using System.Windows.Forms;
using DshEngClass;
using Xunit;
using static PrinoRix.Tests.CeFormTests;
using static PrinoRix.Tests.DebugFormTests;

namespace PrinoRix.Tests
{
    /// <summary>formPRJ opened from formMain's PRJ button; its jobs are the ones the host's S16F11 creates.</summary>
    public class PrjFormTests
    {
        /// <summary>
        /// Recipe RCP1 with an empty parameter list. The host must send it before any job naming
        /// RCP1 can be stored.
        /// </summary>
        const string S15F13 = "S15F13 W <L <U4 1> <BOOLEAN FALSE> <A \"RCP1\"> <L> <A \"body\">>";
        /// <summary>
        /// Host request that creates job PJ-H on carrier CAR-H, with recipe RCP1, process start
        /// TRUE and one event id, 2. The last test reads these values back through the form.
        /// </summary>
        const string S16F11 = "S16F11 W <L <U4 1> <A \"PJ-H\"> <B 0x0D> <L <L <A \"CAR-H\"> <L <U1 1> <U1 2>>>> <L <U1 1> <A \"RCP1\"> <L>> <BOOLEAN TRUE> <L <U4 2>>>";

        /// <summary>A recipe from the host and two carriers on file, then the form with its two jobs PJ-A and PJ-B.</summary>
        static formPRJ OpenWithJobs(Rig rig)
        {
            // Without this recipe, SetInfo logs 'recipe not found', as
            // SetInfoRefusesMissingCarriersMaterialsOrRecipeAndStoresNothing shows.
            rig.HostSend(S15F13);
            // An alloc_id result of 0 is success. The later dumps list the two carriers as CAR-A
            // then CAR-B.
            Assert.Equal(0, new DshCar().alloc_id("CAR-A"));
            Assert.Equal(0, new DshCar().alloc_id("CAR-B"));
            // The form is opened only after the carriers exist, so its carrier and recipe lists
            // include them without a GetList.
            var f = Open<formPRJ>(rig, "btnPrj");
            Alloc(f, "PJ-A");
            Alloc(f, "PJ-B");
            return f;
        }

        [Fact]
        public void AllocatesAndListsIdsButNotACancelledOrTakenOne()
        {
            using (var rig = new Rig())
            {
                var f = OpenWithJobs(rig);
                // A null id is a cancelled box and makes no alloc_id call. Allocating PJ-A again
                // logs -7.
                Alloc(f, null);
                Alloc(f, "PJ-A");
                rig.WaitLog("  obj_info.alloc_id() ei = -7");
                // Only the two allocations in OpenWithJobs log ei = 0, so neither the cancel nor
                // the duplicate allocated anything.
                Assert.Equal(2, rig.Log.Split('\n').Count(l => l == "  obj_info.alloc_id() ei = 0"));
                // The refused duplicate leaves PJ-A as the combo's text.
                Assert.Equal("PJ-A", Ctl<ComboBox>(f, "cbId").Text);
                Press(f, "btnGetList");
                // GetList shows each id once, so the failed attempts added no entry.
                rig.WaitLog("  GetList() id_count = 2\n     0. = PJ-A\n     1. = PJ-B\n");
            }
        }

        [Fact]
        public void SetInfoStoresCarrierAndMaterialJobsAndGetReadsEachBack()
        {
            using (var rig = new Rig())
            {
                var f = OpenWithJobs(rig);
                Choose(f, "cbId", "PJ-A");
                // With cbMF left at its first entry, the job takes carriers: a count of 2 stores
                // CAR-A and CAR-B. cbStart index 1 reads back as prprocessstart True.
                Ctl<TextBox>(f, "txtCarCount").Text = "2";
                Ctl<ComboBox>(f, "cbStart").SelectedIndex = 1;
                Press(f, "btnSetInfo");
                rig.WaitLog("  obj_info.set()  ei=0");
                Choose(f, "cbId", "PJ-B");
                // For PJ-B, cbMF index 1 switches to materials, and a count of 3 yields MID-0 to
                // MID-2 with no carriers. cbStart 0 reads back False, and cbCeid index 1 reads
                // back as event 100, where PJ-A's untouched cbCeid gave 2.
                Ctl<ComboBox>(f, "cbMF").SelectedIndex = 1;
                Ctl<TextBox>(f, "txtMidCount").Text = "3";
                Ctl<ComboBox>(f, "cbStart").SelectedIndex = 0;
                Ctl<ComboBox>(f, "cbCeid").SelectedIndex = 1;
                Press(f, "btnSetInfo");
                Ctl<ComboBox>(f, "cbMF").SelectedIndex = 2;                // OTHERS, which set_prj_info takes with carriers
                // Changing cbMF switches on the count box its choice uses and switches off the
                // other one.
                Assert.True(Ctl<TextBox>(f, "txtCarCount").Enabled);
                Assert.False(Ctl<TextBox>(f, "txtMidCount").Enabled);
                Ctl<ComboBox>(f, "cbMF").SelectedIndex = 1;
                Choose(f, "cbId", "PJ-A");
                // GetInfo reads the stored job, not the form's fields: cbMF sits at index 1, yet
                // PJ-A still dumps its carriers and a mid_count of 0.
                Press(f, "btnGetInfo");
                rig.WaitLog("  obj_info.get() ei=0\n----- DshPrj Class Information -----\n    prjid          = PJ-A\n    state          = 0\n    mf             = 13\n"
                    + "    carid_count    = 2\n       0. CAR-A\n       1. CAR-B\n    mid_count      = 0\n    prrecipemethod = 1\n    rcpid          = RCP1\n"
                    + "    prprocessstart = True\n    ceid_count     = 1\n       0. 2\n");
                // PJ-B's dump keeps its own values, so storing it did not overwrite PJ-A.
                Choose(f, "cbId", "PJ-B");
                Press(f, "btnGetInfo");
                rig.WaitLog("    prjid          = PJ-B\n    state          = 0\n    mf             = 14\n    carid_count    = 0\n    mid_count      = 3\n"
                    + "       0. MID-0\n       1. MID-1\n       2. MID-2\n    prrecipemethod = 1\n    rcpid          = RCP1\n    prprocessstart = False\n    ceid_count     = 1\n       0. 100\n");
            }
        }

        [Fact]
        public void SetInfoRefusesMissingCarriersMaterialsOrRecipeAndStoresNothing()
        {
            using (var rig = new Rig())
            {
                var f = Open<formPRJ>(rig, "btnPrj");
                Alloc(f, "PJ-A");
                // With no carriers or recipe on file, each press fails at the next unmet
                // precondition in turn: carriers, then materials, then the recipe. A count of 26
                // fails the material check, while 2 passes it.
                Press(f, "btnSetInfo");
                rig.WaitLog(" !! carrier not set");
                Ctl<ComboBox>(f, "cbMF").SelectedIndex = 1;
                Ctl<TextBox>(f, "txtMidCount").Text = "26";
                Press(f, "btnSetInfo");
                rig.WaitLog(" !! material not set");
                Ctl<TextBox>(f, "txtMidCount").Text = "2";
                Press(f, "btnSetInfo");
                rig.WaitLog(" !! recipe not found");
                rig.HostSend(S15F13);
                new DshCar().alloc_id("CAR-A");
                // The recipe and the carrier arrive after the form opened, so its lists have to be
                // reloaded here.
                Press(f, "btnGetList");                 // reloads the carrier and recipe lists too
                Ctl<ComboBox>(f, "cbMF").SelectedIndex = 0;
                Ctl<TextBox>(f, "txtCarCount").Text = "2";
                // A carrier count of 2 with one carrier on file is refused again with 'carrier not
                // set'.
                Press(f, "btnSetInfo");
                rig.WaitLog("  GetList() id_count = 1\n     0. = PJ-A\n !! carrier not set\n");
                Ctl<ComboBox>(f, "cbMF").SelectedIndex = 2;     // OTHERS takes the carriers too
                Ctl<TextBox>(f, "txtCarCount").Text = "1";
                // With a count of 1, matching the one carrier on file, the store succeeds.
                Press(f, "btnSetInfo");
                rig.WaitLog("  obj_info.set()  ei=0");
                // Exactly one set line in the whole log shows that every refused press stored
                // nothing.
                Assert.Equal(1, rig.Log.Split('\n').Count(l => l.StartsWith("  obj_info.set()")));
                Press(f, "btnGetInfo");
                // mf reads back as 0 for the OTHERS entry, and only CAR-A is stored.
                rig.WaitLog("  obj_info.get() ei=0\n----- DshPrj Class Information -----\n    prjid          = PJ-A\n    state          = 0\n    mf             = 0\n    carid_count    = 1\n       0. CAR-A\n    mid_count      = 0\n");
            }
        }

        [Fact]
        public void DeleteRemovesTheJobAndAnIdTheHostDeletedIsUnknown()
        {
            using (var rig = new Rig())
            {
                var f = OpenWithJobs(rig);
                Choose(f, "cbId", "PJ-A");
                // Deleting PJ-A from the form also takes it out of the combo.
                Press(f, "btnDelIno");
                rig.WaitLog("  obj_info.delete() ei=0");
                Assert.Equal(new[] { "PJ-B" }, Ctl<ComboBox>(f, "cbId").Items.Cast<string>());
                // The host deletes PJ-B itself; S16F18 lists PJ-B with TRUE and an empty error
                // list.
                Assert.Equal("S16F18 <L <L <A \"PJ-B\">> <L <BOOLEAN TRUE> <L>>>", rig.HostSend("S16F17 W <L <A \"PJ-B\">>"));
                Press(f, "btnGetInfo");                 // the combo still offers PJ-B
                // Reading the id the host deleted logs -6, the same code an unknown id gives.
                rig.WaitLog("  obj_info.get() ei=-6");
                Press(f, "btnDelIno");
                // Deleting the now unknown id logs -6 as well, yet the form still takes it out of
                // the combo. No dump is ever written in this test.
                rig.WaitLog("  obj_info.delete() ei=-6");
                Assert.Empty(Ctl<ComboBox>(f, "cbId").Items);
                Assert.DoesNotContain("DshPrj Class", rig.Log);
            }
        }

        [Fact]
        public void StateIsSetOnTheLoadedJobAndGetInfoLoadsTheOthersState()
        {
            using (var rig = new Rig())
            {
                var f = OpenWithJobs(rig);
                Choose(f, "cbId", "PJ-A");
                Press(f, "btnGetInfo");
                Choose(f, "cbState", "PAUSING");
                // SetState acts on the job loaded by the preceding GetInfo, and PAUSING reads back
                // as 6.
                Press(f, "btnSetState");
                Press(f, "btnGetState");
                rig.WaitLog("    prjid = PJ-A  state = 6");
                Choose(f, "cbId", "PJ-B");
                // Loading PJ-B with GetInfo shows its own state 0, so PJ-A's state did not carry
                // over.
                Press(f, "btnGetInfo");
                Press(f, "btnGetState");
                rig.WaitLog("    prjid = PJ-B  state = 0");
            }
        }

        [Fact]
        public void TheJobTheHostCreatesIsListedAndReadByTheForm()
        {
            using (var rig = new Rig())
            {
                var f = Open<formPRJ>(rig, "btnPrj");
                rig.HostSend(S16F11);
                // The form was open before the host created PJ-H, so GetList is needed to show it.
                // GetInfo then reads PJ-H without the test choosing an id.
                Press(f, "btnGetList");
                rig.WaitLog("  GetList() id_count = 1\n     0. = PJ-H\n");
                Press(f, "btnGetInfo");
                rig.WaitLog("  obj_info.get() ei=0\n----- DshPrj Class Information -----\n    prjid          = PJ-H\n    state          = 0\n    mf             = 13\n"
                    + "    carid_count    = 1\n       0. CAR-H\n    mid_count      = 0\n    prrecipemethod = 1\n    rcpid          = RCP1\n"
                    + "    prprocessstart = True\n    ceid_count     = 1\n       0. 2\n");
            }
        }
    }
}
