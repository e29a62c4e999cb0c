/*
 * Tests the carrier form against the engine's carrier store. Tests allocate, set, read and delete
 * carriers through the form's buttons; in one test the host also reads and writes carriers with
 * S3F17. Results are checked in the program log and in the form's boxes. Put, Slot, SetInfo,
 * SlotLines and Count build the inputs and the expected log text. Open, Ctl, Press, Choose and
 * Alloc come from CeFormTests and DebugFormTests through the static imports.
 */
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using Xunit;
using static PrinoRix.Tests.CeFormTests;
using static PrinoRix.Tests.DebugFormTests;

namespace PrinoRix.Tests
{
    /// <summary>formCAR opened from formMain's CAR button; its carriers are the engine's, which the host's S3F17 also reads and writes.</summary>
    public class CarFormTests
    {
        static void Put(Form f, string name, string text) { Ctl<TextBox>(f, name).Text = text; }

        /// <summary>
        /// Slot boxes are numbered from 1. Single throws if no box, or more than one box, has the
        /// name.
        /// </summary>
        static TextBox Slot(Form f, int n) { return f.Controls.OfType<TextBox>().Single(t => t.Name == "txtSlot_" + n); }

        /// <summary>Set info for the typed id with these slot ids (the other boxes as they are).</summary>
        static void SetInfo(Form f, string id, params int[] slots)
        {
            // The id is typed rather than chosen, so it need not be allocated first.
            Ctl<ComboBox>(f, "cbId").Text = id;
            // The slot count is the number of ids given; for example SetInfo(f, "CAR_A", 11, 12,
            // 13) writes 3 and fills boxes 1 to 3.
            Put(f, "txtSlotCount", slots.Length.ToString());
            for (int i = 0; i < slots.Length; i++) Slot(f, i + 1).Text = slots[i].ToString();
            Press(f, "btnSetInfo");
        }

        static string SlotLines(int i, int id, string mid, string substid, string loc)
        {
            // The index is padded to two characters after five spaces, so SlotLines(0, 11, …)
            // begins with six spaces, then "0. slotid     = 11".
            return "     " + i.ToString().PadLeft(2) + ". slotid     = " + id + "\n        mid         = " + mid
                 + "\n        substid     = " + substid + "\n        location    = " + loc;
        }

        /// <summary>
        /// Regex.Escape makes dots and brackets in the log text match literally.
        /// </summary>
        static int Count(Rig rig, string text) { return Regex.Matches(rig.Log, Regex.Escape(text)).Count; }

        /// <summary>
        /// CAR_A is allocated second yet is listed first, and the newest id becomes the chosen one.
        /// </summary>
        [Fact]
        public void AllocatedIdsAreListedAndTheNewOneChosen()
        {
            using (var rig = new Rig())
            {
                var f = Open<formCAR>(rig, "btnCar");
                Alloc(f, "CAR_B");
                Alloc(f, "CAR_A");
                Assert.Equal(2, Count(rig, "  obj_info.alloc_id() ei = 0\n"));
                Assert.Equal("CAR_A", Ctl<ComboBox>(f, "cbId").Text);
                Assert.Equal(new[] { "CAR_A", "CAR_B" }, Ctl<ComboBox>(f, "cbId").Items.Cast<string>());
                Press(f, "btnGetList");
                rig.WaitLog("  GetList() id_count = 2\n     0. = CAR_A\n     1. = CAR_B\n");
            }
        }

        [Fact]
        public void SetInfoStoresEachCarrierAndGetInfoReadsItBack()
        {
            using (var rig = new Rig())
            {
                var f = Open<formCAR>(rig, "btnCar");
                Put(f, "txtUsage", "TEST");
                Put(f, "txtLocation", "LP1");
                Put(f, "txtIdStatus", "2");
                Put(f, "txtMapStatus", "1");
                Put(f, "txtAccStatus", "3");
                Put(f, "txtSubstid", "S9");
                Put(f, "txtMid", "M9");
                // Mid, substid and location are taken from the shared boxes for every slot, as the
                // three SlotLines show.
                SetInfo(f, "CAR_A", 11, 12, 13);
                rig.WaitLog("  obj_info.set()  ei=0\n----- DshCar Class information -----\n    carid      = CAR_A\n");
                Put(f, "txtUsage", "FILLER");
                // The second carrier changes only the usage, which shows that it does not
                // overwrite CAR_A's record.
                SetInfo(f, "CAR_B", 7);
                Ctl<ComboBox>(f, "cbId").Text = "CAR_A";
                Press(f, "btnGetInfo");
                rig.WaitLog("  obj_info.get()  carid = CAR_A  ei=0\n----- DshCar Class information -----\n    carid      = CAR_A\n    capacity   = 25\n"
                    + "    usage      = TEST\n    location   = LP1\n    map status = 1\n    acc status = 3\n    Id  status = 2\n    slot count = 3\n"
                    + SlotLines(0, 11, "M9", "S9", "LP1") + "\n" + SlotLines(1, 12, "M9", "S9", "LP1") + "\n" + SlotLines(2, 13, "M9", "S9", "LP1") + "\n");
                // choosing a carrier in the list fills the boxes with its record
                Press(f, "btnGetList");
                Choose(f, "cbId", "CAR_B");
                // CAR_B has one slot with id 7.
                Assert.Equal(new[] { "FILLER", "1", "7" }, new[] { Ctl<TextBox>(f, "txtUsage").Text, Ctl<TextBox>(f, "txtSlotCount").Text, Slot(f, 1).Text });
                Choose(f, "cbId", "CAR_A");
                Assert.Equal(new[] { "TEST", "3", "13" }, new[] { Ctl<TextBox>(f, "txtUsage").Text, Ctl<TextBox>(f, "txtSlotCount").Text, Slot(f, 3).Text });
            }
        }

        /// <summary>
        /// The host's reply carries ack 0 and an empty error list. Updating CAR_A sets the capacity
        /// to its two slots and takes mids W1 and W2 from the ContentMap.
        /// </summary>
        [Fact]
        public void TheHostsProceedWithCarrierAndTheFormMeetTheSameCarrier()
        {
            using (var rig = new Rig())
            {
                var f = Open<formCAR>(rig, "btnCar");
                Put(f, "txtUsage", "TEST");
                SetInfo(f, "CAR_A", 11, 12);
                // the host reads the form's carrier (its slots stay) and writes usage and the substrates into it
                Assert.Equal("S3F18 <L <U1 0> <L>>", rig.HostSend("S3F17 W <L <U4 1> <A \"ProceedWithCarrier\"> <A \"CAR_A\"> <U1 1> <L <L <A \"Usage\"> <A \"PRODUCT\">> "
                    + "<L <A \"ContentMap\"> <L <L <A \"LOT1\"> <A \"W1\">> <L <A \"LOT2\"> <A \"W2\">>>>>>"));
                Press(f, "btnGetInfo");
                rig.WaitLog("  obj_info.get()  carid = CAR_A  ei=0\n----- DshCar Class information -----\n    carid      = CAR_A\n    capacity   = 2\n    usage      = PRODUCT\n");
                rig.WaitLog("    slot count = 2\n" + SlotLines(0, 11, "W1", "K1234", "SOURCE") + "\n" + SlotLines(1, 12, "W2", "K1234", "SOURCE") + "\n");
                // a carrier the host makes is in the form's list with the host's slots
                Assert.Equal("S3F18 <L <U1 0> <L>>", rig.HostSend("S3F17 W <L <U4 2> <A \"ProceedWithCarrier\"> <A \"CAR_H\"> <U1 1> <L <L <A \"SlotMap\"> <L <U1 3>>> "
                    + "<L <A \"ContentMap\"> <L <L <A \"LOT3\"> <A \"W3\">>>>>>"));
                Press(f, "btnGetList");
                rig.WaitLog("  GetList() id_count = 2\n     0. = CAR_A\n     1. = CAR_H\n");
                // CAR_H was created by the host with SlotMap <U1 3>, so its single slot has id 3.
                Choose(f, "cbId", "CAR_H");
                Assert.Equal("1", Ctl<TextBox>(f, "txtSlotCount").Text);
                Put(f, "txtSlotPos", "0");
                Press(f, "btnGetSlotMap");
                rig.WaitLog("  obj_info.slot_list[0]\n      0. slotid     = 3\n        mid         = W3\n");
            }
        }

        /// <summary>
        /// Delete removes the chosen carrier, CAR_B, which was allocated last; reading it
        /// afterwards gives ei −6.
        /// </summary>
        [Fact]
        public void DeleteTakesTheCarrierOutOfTheList()
        {
            using (var rig = new Rig())
            {
                var f = Open<formCAR>(rig, "btnCar");
                Alloc(f, "CAR_A");
                Alloc(f, "CAR_B");
                Press(f, "btnDelIno");
                rig.WaitLog("  obj_info.delete()  ei=0\n");
                Assert.Equal(new[] { "CAR_A" }, Ctl<ComboBox>(f, "cbId").Items.Cast<string>());
                Press(f, "btnGetInfo");
                rig.WaitLog("  obj_info.get()  carid = CAR_A  ei=0\n");
                Ctl<ComboBox>(f, "cbId").Text = "CAR_B";
                Press(f, "btnGetInfo");
                rig.WaitLog("  obj_info.get()  carid = CAR_B  ei=-6\n");
            }
        }

        [Fact]
        public void StatusLocationAndUsageAreSetAndGot()
        {
            using (var rig = new Rig())
            {
                var f = Open<formCAR>(rig, "btnCar");
                Alloc(f, "CAR_A");
                Put(f, "txtIdStatus", "2");
                Press(f, "btnSetIdState");
                Put(f, "txtMapStatus", "1");
                Press(f, "btnSetMapStatus");
                Put(f, "txtAccStatus", "3");
                Press(f, "btnSetAccStatus");
                Put(f, "txtLocation", "LP2");
                Press(f, "btnSetLocation");
                Put(f, "txtUsage", "DUMMY");
                Press(f, "btnSetUsage");
                // The boxes are reset to "0" before reading, so the logged values must come from
                // the engine. The log spells the location label "locatin".
                foreach (var b in new[] { "txtIdStatus", "txtMapStatus", "txtAccStatus", "txtLocation", "txtUsage" }) Put(f, b, "0");
                foreach (var b in new[] { "btnGetState", "btnGetMapStatus", "btnGetAccStatus", "btnGetLocation", "btnGetUsage" }) Press(f, b);
                rig.WaitLog("  obj_info.id_status\n    IdStatus = 2\n  obj_info.map_status\n    MapStatus = 1\n  obj_info.acc_status\n    AccessStatus = 3\n"
                    + "  obj_info.locatin\n    location = LP2\n  obj_info.usage\n    usage    = DUMMY\n");
            }
        }

        /// <summary>
        /// Slot position 1 is the second slot (positions start at 0), and its id comes from box 2.
        /// </summary>
        [Fact]
        public void OneSlotIsSetFromItsBoxAndGot()
        {
            using (var rig = new Rig())
            {
                var f = Open<formCAR>(rig, "btnCar");
                SetInfo(f, "CAR_A", 11, 12, 13);
                SetInfo(f, "CAR_B", 21, 22);
                Press(f, "btnGetList");
                Choose(f, "cbId", "CAR_A");
                Slot(f, 2).Text = "42";
                Put(f, "txtSlotPos", "1");
                Press(f, "btnSetSlotMap");
                Press(f, "btnGetSlotMap");
                rig.WaitLog("  obj_info.slot_list[1]\n" + SlotLines(1, 42, "K1234", "K1234", "SOURCE") + "\n");
            }
        }

        /// <summary>
        /// Alloc with null is treated as a cancelled box and logs nothing. Allocating CAR_A again
        /// gives ei −7, so only two alloc lines appear. An unknown id gives −6 from both get and
        /// delete and prints no carrier block.
        /// </summary>
        [Fact]
        public void CancelledBoxTakenIdUnknownIdAndSlotOutsideTheCarrierChangeNothing()
        {
            using (var rig = new Rig())
            {
                var f = Open<formCAR>(rig, "btnCar");
                Alloc(f, "CAR_A");
                Alloc(f, null);
                Alloc(f, "CAR_A");
                rig.WaitLog("  obj_info.alloc_id() ei = 0\n  obj_info.alloc_id() ei = -7\n");
                Assert.Equal(new[] { "CAR_A" }, Ctl<ComboBox>(f, "cbId").Items.Cast<string>());
                Ctl<ComboBox>(f, "cbId").Text = "NO_CAR";
                Press(f, "btnGetInfo");
                Press(f, "btnDelIno");
                rig.WaitLog("  obj_info.get()  carid = NO_CAR  ei=-6\n  obj_info.delete()  ei=-6\n");
                Assert.DoesNotContain("DshCar Class", rig.Log);
                Assert.Equal(new[] { "CAR_A" }, Ctl<ComboBox>(f, "cbId").Items.Cast<string>());
                // a slot count outside 1..25 makes a full carrier
                Put(f, "txtSlotCount", "26");
                Ctl<ComboBox>(f, "cbId").Text = "CAR_A";
                Press(f, "btnSetInfo");
                // The box is rewritten to 25 to match the full carrier.
                Assert.Equal("25", Ctl<TextBox>(f, "txtSlotCount").Text);
                rig.WaitLog("    slot count = 25\n");
                // Positions 25 and −1 both fall outside 0..24, and each position is tried by get
                // and set, giving four errors.
                foreach (var pos in new[] { "25", "-1" })
                {
                    Put(f, "txtSlotPos", pos);
                    Press(f, "btnGetSlotMap");
                    Press(f, "btnSetSlotMap");
                }
                Assert.Equal(4, Count(rig, " !! slot pos error(0-24) \n"));
                Assert.DoesNotContain("obj_info.slot_list[", rig.Log);
            }
        }
    }
}
