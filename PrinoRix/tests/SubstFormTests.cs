/*
 * Drives the substrate window, opened from the main window. Fields are typed or picked, stored
 * under an id with SetInfo, and read back as dumps in the main window's log. Put, Pick, Hist and
 * Info fill the form, and Dump and HistLine build the exact text a GetInfo must log. Location
 * history stays on the form until SetInfo stores it with the substrate. The host's S3F17 content
 * map writes lot ids into the same substrates the form reads.
 */
using System;
using System.Globalization;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using Xunit;
using static PrinoRix.Tests.CeFormTests;
using static PrinoRix.Tests.DebugFormTests;

namespace PrinoRix.Tests
{
    /// <summary>formSUBST opened from formMain's Subst button; its substrates are the engine's, which the host's S3F17 content map also writes.</summary>
    public class SubstFormTests
    {
        /// <summary>
        /// Sets the text directly, so a combo can be given a value that is not in its list.
        /// </summary>
        static void Put(Form f, string name, string text) { Ctl<Control>(f, name).Text = text; }

        /// <summary>
        /// Selects by position. For the location combos, index n appears in the dumps as LOC-n; for
        /// example, index 5 gives LOC-5.
        /// </summary>
        static void Pick(Form f, string combo, int index) { Ctl<ComboBox>(f, combo).SelectedIndex = index; }

        static void Hist(Form f, string loc, string tin, string tout)
        {
            // Fills the history fields and adds one entry to the form's list, which txtHCount
            // counts.
            Put(f, "cbHLocId", loc);
            Put(f, "txtTimeIn", tin);
            Put(f, "txtTimeOut", tout);
            Press(f, "btnAddLocHist");
        }

        static void Info(Form f, string button, string id)
        {
            // Types the id instead of choosing it, so an unallocated or unknown id can be used.
            // SetInfo on a typed new id creates that substrate.
            Put(f, "cbId", id);
            Press(f, button);
        }

        static string Dump(string state, string name, string acq, string lot, string loc, string src, string dst, string bloc, string pos,
                           string idst, string mat, string proc, string locst, string usage, string type, int hist)
        {
            // The history count appears twice, once as a field and once under the history heading,
            // and any HistLine entries follow it.
            return "----- DshSubst Class Information ----\n   state           = " + state + "\n   name            = " + name
                + "\n   acquired_id     = " + acq + "\n   lot_id          = " + lot + "\n   location        = " + loc
                + "\n   source          = " + src + "\n   destination     = " + dst + "\n   batch_location  = " + bloc
                + "\n   pos_in_batch    = " + pos + "\n   id_status       = " + idst + "\n   material_status = " + mat
                + "\n   proc_state      = " + proc + "\n   loc_state       = " + locst + "\n   usage           = " + usage
                + "\n   type            = " + type + "\n   hist_count      = " + hist + "\n----- DshSubst - LocHist information -----\n  hist count = " + hist + "\n";
        }

        static string HistLine(int i, string loc, string tin, string tout)
        {
            // One history entry as dumped, numbered from 0.
            return "    " + i + ". Location = " + loc + "\n       TimeIn     = " + tin + "\n       TimeOut    = " + tout + "\n";
        }

        /// <summary>
        /// The text is escaped, so characters such as '(' and '.' match literally.
        /// </summary>
        static int Count(Rig rig, string text) { return Regex.Matches(rig.Log, Regex.Escape(text)).Count; }

        [Fact]
        public void AllocatedIdsAreListedAndTheNewOneChosen()
        {
            using (var rig = new Rig())
            {
                var f = Open<formSUBST>(rig, "btnSubst");
                Alloc(f, "W_B");
                Alloc(f, "W_A");
                Assert.Equal(2, Count(rig, "  obj_info.alloc_id() ei = 0\n"));
                // The combo shows the latest allocation, W_A.
                Assert.Equal("W_A", Ctl<ComboBox>(f, "cbId").Text);
                Press(f, "btnGetList");
                // W_A is listed before W_B even though W_B was allocated first, and the combo
                // takes the same order.
                rig.WaitLog("  GetList() id_count = 2\n     0. = W_A\n     1. = W_B\n");
                Assert.Equal(new[] { "W_A", "W_B" }, Ctl<ComboBox>(f, "cbId").Items.Cast<string>());
            }
        }

        [Fact]
        public void SetInfoStoresEveryFieldAndTheHistoryAndGetInfoReadsThemBack()
        {
            using (var rig = new Rig())
            {
                var f = Open<formSUBST>(rig, "btnSubst");
                Put(f, "txtAcqID", "ACQ-1");
                Put(f, "txtLotId", "LOT-A");
                // Every field is filled before any id exists. The picked indexes come back as the
                // same numbers or as LOC-n.
                Pick(f, "cbSubstLoc", 5);
                Pick(f, "cbSource", 1);
                Pick(f, "cbDest", 7);
                Put(f, "txtBatchLocID", "BL-2");
                Put(f, "txtPosInBatch", "P-3");
                Pick(f, "cbStatus", 2);
                Pick(f, "cbIdStatus", 3);
                Pick(f, "cbMaterialStatus", 1);
                Pick(f, "cbProcState", 4);
                Pick(f, "cbLocState", 1);
                Pick(f, "cbUsage", 2);
                Pick(f, "cbType", 3);
                Hist(f, "LOC-4", "T1", "T2");
                Hist(f, "LOC-6", "T3", "T4");
                // Both history entries are stored with W_A by the SetInfo that names it.
                Info(f, "btnSetInfo", "W_A");
                rig.WaitLog("  obj_info.set()  ei=0\n----- DshSubst Class Information ----\n");
                // W_B gets the same fields with a new lot and an emptied history, so SetInfo
                // copies the form as it stands.
                Put(f, "txtLotId", "LOT-B");
                Press(f, "btnResetLocHist");
                Info(f, "btnSetInfo", "W_B");
                // Reading W_A loads its two entries back into the form, so txtHCount follows the
                // stored substrate.
                Info(f, "btnGetInfo", "W_A");
                rig.WaitLog("  obj_info.get()  ei=0\n" + Dump("2", "W_A", "ACQ-1", "LOT-A", "LOC-5", "LOC-1", "LOC-7", "BL-2", "P-3", "3", "1", "4", "1", "2", "3", 2)
                    + HistLine(0, "LOC-4", "T1", "T2") + HistLine(1, "LOC-6", "T3", "T4"));
                Assert.Equal("2", Ctl<TextBox>(f, "txtHCount").Text);
                Info(f, "btnGetInfo", "W_B");
                // W_B has lot LOT-B and no history.
                rig.WaitLog("  obj_info.get()  ei=0\n" + Dump("2", "W_B", "ACQ-1", "LOT-B", "LOC-5", "LOC-1", "LOC-7", "BL-2", "P-3", "3", "1", "4", "1", "2", "3", 0));
                Assert.Equal("0", Ctl<TextBox>(f, "txtHCount").Text);
            }
        }

        [Fact]
        public void EachAttributeIsSetAndGot()
        {
            using (var rig = new Rig())
            {
                var f = Open<formSUBST>(rig, "btnSubst");
                Alloc(f, "W_A");
                // Each case sets one field with its own button, puts another value in the control,
                // then reads the field back with the matching get button. The log must show the
                // same value for set and get. Combo entries are chosen by text and logged as their
                // index; for example, Lost is logged as 6.
                var cases = new[]
                {
                    new { ctl = "txtAcqID", v = "ACQ-9", btn = "AcqID", field = "acquired_id", shown = "ACQ-9" },
                    new { ctl = "txtLotId", v = "LOT-9", btn = "LotId", field = "lot_id", shown = "LOT-9" },
                    new { ctl = "cbSubstLoc", v = "LOC-8", btn = "LocId", field = "location", shown = "LOC-8" },
                    new { ctl = "cbSource", v = "LOC-6", btn = "Source", field = "source", shown = "LOC-6" },
                    new { ctl = "cbDest", v = "LOC-9", btn = "Dest", field = "destination", shown = "LOC-9" },
                    new { ctl = "txtBatchLocID", v = "BL-9", btn = "BatchLoc", field = "batch_location", shown = "BL-9" },
                    new { ctl = "txtPosInBatch", v = "P-9", btn = "PosInBat", field = "pos_in_batch", shown = "P-9" },
                    new { ctl = "cbStatus", v = "AtWork", btn = "State", field = "state", shown = "1" },
                    new { ctl = "cbIdStatus", v = "ConfirmationFailed", btn = "IdStatus", field = "id_status", shown = "3" },
                    new { ctl = "cbMaterialStatus", v = "State-2", btn = "MateStat", field = "material_status", shown = "2" },
                    new { ctl = "cbProcState", v = "Lost", btn = "ProcState", field = "proc_state", shown = "6" },
                    new { ctl = "cbLocState", v = "Occupied", btn = "LocStat", field = "loc_state", shown = "1" },
                    new { ctl = "cbType", v = "CD", btn = "Type", field = "type", shown = "2" },
                    new { ctl = "cbUsage", v = "Filler", btn = "Usage", field = "usage", shown = "2" },
                };
                foreach (var c in cases)
                {
                    var cb = Ctl<Control>(f, c.ctl) as ComboBox;
                    // A value found in the combo's list is chosen; any other value is typed.
                    if (cb != null && cb.Items.Contains(c.v)) Choose(f, c.ctl, c.v); else Put(f, c.ctl, c.v);
                    Press(f, "btnSet" + c.btn);
                    // Resetting to index 0 or to 'x' before the get proves the value came back
                    // from the engine, not from the control.
                    if (cb != null) cb.SelectedIndex = 0; else Put(f, c.ctl, "x");
                    Press(f, "btnGet" + c.btn);
                    rig.WaitLog("  obj_info." + c.field + "(set) = " + c.shown + "\n  obj_info." + c.field + "(get) = " + c.shown + "\n");
                }
            }
        }

        [Fact]
        public void HistoryIsAddedResetCountedAndDumpedFromTheStoredSubstrate()
        {
            using (var rig = new Rig())
            {
                var f = Open<formSUBST>(rig, "btnSubst");
                // The update buttons write the current time as 16 digits, from year to hundredths
                // of a second. Because the strings have a fixed width, ordinal comparison checks
                // that the time lies between before and after.
                var before = DateTime.Now.ToString("yyyyMMddHHmmssff", CultureInfo.InvariantCulture);
                Put(f, "txtTimeIn", "x");
                Put(f, "txtTimeOut", "x");
                Press(f, "btnUpdateIn");
                Press(f, "btnUpdateOut");
                var after = DateTime.Now.ToString("yyyyMMddHHmmssff", CultureInfo.InvariantCulture);
                foreach (var t in new[] { "txtTimeIn", "txtTimeOut" })
                {
                    var now = Ctl<TextBox>(f, t).Text;
                    Assert.True(now.Length == 16 && string.CompareOrdinal(before, now) <= 0 && string.CompareOrdinal(now, after) <= 0, t + " = " + now);
                }
                Hist(f, "LOC-1", "T1", "T2");
                // Reset empties the form's history, and the two additions that follow give a count
                // of 2.
                Press(f, "btnResetLocHist");
                Assert.Equal("0", Ctl<TextBox>(f, "txtHCount").Text);
                Hist(f, "LOC-3", "T5", "T6");
                Hist(f, "LOC-4", "T7", "T8");
                Assert.Equal("2", Ctl<TextBox>(f, "txtHCount").Text);
                Info(f, "btnSetInfo", "W_A");
                // After storing, btnGetHistCount reports the count held by the stored substrate.
                Press(f, "btnGetHistCount");
                rig.WaitLog("  obj_info.hist_count = 2\n");
                // This third entry exists only on the form. The stored dump shows two entries, and
                // reading them sets txtHCount back to 2.
                Hist(f, "LOC-5", "T9", "T9");
                Press(f, "btnGetLocHist");
                rig.WaitLog("----- DshSubst - LocHist information -----\n  hist count = 2\n" + HistLine(0, "LOC-3", "T5", "T6") + HistLine(1, "LOC-4", "T7", "T8"));
                Assert.Equal("2", Ctl<TextBox>(f, "txtHCount").Text);
            }
        }

        [Fact]
        public void TheHostsContentMapWritesTheFormsSubstrateAndMakesNewOnes()
        {
            using (var rig = new Rig())
            {
                var f = Open<formSUBST>(rig, "btnSubst");
                Put(f, "txtAcqID", "ACQ-1");
                Put(f, "txtLotId", "LOT-A");
                // W1 is stored with ACQ-1 and LOT-A before the host's map names W1 and W2. S3F18
                // answers 0 with no errors.
                Info(f, "btnSetInfo", "W1");
                Assert.Equal("S3F18 <L <U1 0> <L>>", rig.HostSend("S3F17 W <L <U4 1> <A \"ProceedWithCarrier\"> <A \"CAR01\"> <U1 1> <L <L <A \"Capacity\"> <U1 2>> "
                    + "<L <A \"SlotMap\"> <L <U1 3> <U1 3>>> <L <A \"ContentMap\"> <L <L <A \"LOT1\"> <A \"W1\">> <L <A \"LOT2\"> <A \"W2\">>>>>>"));
                // The map creates W2, so two ids are listed.
                Press(f, "btnGetList");
                rig.WaitLog("  GetList() id_count = 2\n     0. = W1\n     1. = W2\n");
                Info(f, "btnGetInfo", "W1");
                // W1 keeps ACQ-1 while its lot becomes LOT1, and the new W2 has an empty acquired
                // id.
                rig.WaitLog("   name            = W1\n   acquired_id     = ACQ-1\n   lot_id          = LOT1\n");
                Info(f, "btnGetInfo", "W2");
                rig.WaitLog("   name            = W2\n   acquired_id     = \n   lot_id          = LOT2\n");
            }
        }

        [Fact]
        public void DeleteTakesTheSubstrateOutOfTheList()
        {
            using (var rig = new Rig())
            {
                var f = Open<formSUBST>(rig, "btnSubst");
                Alloc(f, "W_A");
                Alloc(f, "W_B");
                // The delete takes W_B, the id allocated last and shown in the combo. Reading W_B
                // afterwards logs -6.
                Press(f, "btnDelIno");
                rig.WaitLog("  obj_info.delete()  ei=0\n");
                Assert.Equal(new[] { "W_A" }, Ctl<ComboBox>(f, "cbId").Items.Cast<string>());
                Info(f, "btnGetInfo", "W_B");
                rig.WaitLog("  obj_info.get()  ei=-6\n");
            }
        }

        [Fact]
        public void CancelledBoxTakenIdUnknownIdAndFullHistoryChangeNothing()
        {
            using (var rig = new Rig())
            {
                var f = Open<formSUBST>(rig, "btnSubst");
                Alloc(f, "W_A");
                // The null id makes no call, so the duplicate's -7 directly follows the first
                // success, and the list holds one W_A.
                Alloc(f, null);
                Alloc(f, "W_A");
                rig.WaitLog("  obj_info.alloc_id() ei = 0\n  obj_info.alloc_id() ei = -7\n");
                Assert.Equal(new[] { "W_A" }, Ctl<ComboBox>(f, "cbId").Items.Cast<string>());
                Hist(f, "LOC-1", "T1", "T2");
                // GetInfo and delete on an unknown id each log -6 and write no dump.
                Info(f, "btnGetInfo", "NO_W");
                Info(f, "btnDelIno", "NO_W");
                rig.WaitLog("  obj_info.get()  ei=-6\n  obj_info.delete()  ei=-6\n");
                Assert.DoesNotContain("DshSubst Class", rig.Log);
                // Each press of btnAddLocHist adds another copy of the entry, up to 128.
                Assert.Equal("1", Ctl<TextBox>(f, "txtHCount").Text);
                for (int i = 1; i < 128; i++) Press(f, "btnAddLocHist");
                Assert.Equal("128", Ctl<TextBox>(f, "txtHCount").Text);
                // With Answer(true) given for the press beyond 128, the count stays at 128.
                Answer(true);
                Press(f, "btnAddLocHist");
                Assert.Equal("128", Ctl<TextBox>(f, "txtHCount").Text);
                // SetInfo stores all 128 entries with W_A.
                Info(f, "btnSetInfo", "W_A");
                rig.WaitLog("   hist_count      = 128\n");
            }
        }
    }
}
