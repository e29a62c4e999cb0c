/*
 * Drives the four variable forms through their own buttons and checks the text each button appends
 * to the rig's log. VarForm opens a form by clicking a main-form button and finds it among
 * Application.OpenForms by type name. It then reaches the form's controls by field name through
 * Rig.Field, so a test picks an ID, fills boxes and clicks as a user would. Press returns only the
 * log text added during one click, so each assertion sees a single button's output. Each test
 * creates and disposes its own Rig. Within a test, later steps depend on earlier ones, such as a
 * resize before an array write.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using Xunit;

namespace PrinoRix.Tests
{
    /// <summary>A variable form (formEC, formSV, formDV, formV) opened from formMain's button as a user does.</summary>
    sealed class VarForm
    {
        /// <summary>
        /// The form this wrapper drives; tests can also reach its controls through it directly, as
        /// the unlisted-ID test does with cbId.
        /// </summary>
        public readonly Form F;
        /// <summary>
        /// Kept only so Press can read the rig's log before and after a click.
        /// </summary>
        readonly Rig rig;

        /// <summary>
        /// The form is searched right after the click, so the click must have opened it by the time
        /// Click returns.
        /// </summary>
        public VarForm(Rig rig, string button, string form)
        {
            this.rig = rig;
            rig.Click(button);
            // Takes the last matching entry in Application.OpenForms; if none matches, Last throws
            // InvalidOperationException and the test fails here.
            F = Application.OpenForms.Cast<Form>().Last(f => f.GetType().Name == form);
        }

        public void Select(string name)
        {
            var cb = (ComboBox)Rig.Field<Control>(F, "cbId");
            // The name must be listed; without this check IndexOf would return -1 and the
            // assignment would clear the selection instead of failing. Items are cast to string,
            // so a non-string item throws.
            Assert.Contains(name, cb.Items.Cast<string>());
            cb.SelectedIndex = cb.Items.IndexOf(name);
        }

        /// <summary>
        /// Sets Text of any named control, including the combo box, which lets a test type an ID
        /// that is not in the list.
        /// </summary>
        public void Type(string box, string text) { Rig.Field<Control>(F, box).Text = text; }

        /// <summary>Presses a button of the form and returns what it logged.</summary>
        public string Press(string button)
        {
            // Log length before the click; only text appended after it is returned. For example, a
            // log of 120 characters that grows to 150 yields its last 30.
            int n = rig.Log.Length;
            ((Button)Rig.Field<Control>(F, button)).PerformClick();
            // Only output logged by the time PerformClick returns is captured. If the log became
            // shorter than n, Substring would throw ArgumentOutOfRangeException.
            return rig.Log.Substring(n);
        }

        /// <summary>
        /// Set and Check share txtVal, so each call overwrites what the previous one typed.
        /// </summary>
        public string Set(string text) { Type("txtVal", text); return Press("btnSetVal"); }
        public string Check(string text) { Type("txtVal", text); return Press("btnCheckVal"); }
    }

    public class VariableFormTests
    {
        // ---- ID list, full dump and the one-field buttons ----

        [Fact]
        public void EcListsIdsDumpsInfoAndShowsEachField()
        {
            using (var rig = new Rig())
            {
                var ec = new VarForm(rig, "btnEc", "formEC");
                ec.Select("Int4Test");
                // The leading space keeps 1027 from matching inside a longer number in the ID
                // column.
                Assert.Contains(" 1027 Int4Test", ec.Press("btnGetList"));
                // The full dump is kept in a variable because two facts are checked in it.
                string all = ec.Press("btnGetAll");
                Assert.Contains("----- DshEC Class Information -----", all);
                Assert.Contains("Int4Test", all);
                Assert.Contains("vname = Int4Test", ec.Press("btnGetName"));
                // Each one-field button logs a labelled line; the spaces inside the expected text
                // must match the log's alignment exactly.
                Assert.Contains("nominal = 0", ec.Press("btnGetNominal"));
                Assert.Contains("min     = -1000", ec.Press("btnGetMin"));
                Assert.Contains("max     = 1000", ec.Press("btnGetMax"));
                Assert.Contains("fmt   = I4", ec.Press("btnGetFormat"));
                Assert.Contains("size    = 1", ec.Press("btnGetArraySize"));
                // Units are checked on ManualTimer, which has non-empty units, rather than on
                // Int4Test.
                ec.Select("ManualTimer");
                Assert.Contains("units = s", ec.Press("btnGetUnits"));
            }
        }

        [Fact]
        public void SvListsIdsDumpsInfoAndShowsEachField()
        {
            using (var rig = new Rig())
            {
                var sv = new VarForm(rig, "btnSv", "formSV");
                sv.Select("SpoolCountTotal");
                Assert.Contains(" 8233 SpoolCountTotal", sv.Press("btnGetList"));
                Assert.Contains("----- DshSV Class Information -----", sv.Press("btnGetAll"));
                Assert.Contains("vname = SpoolCountTotal", sv.Press("btnGetName"));
                Assert.Contains("fmt   = U4", sv.Press("btnGetFormat"));
                Assert.Contains("size    = 1", sv.Press("btnGetArraySize"));
                // For this SV only the labels are checked, so any units, nominal, min or max value
                // passes.
                Assert.Contains("units = ", sv.Press("btnGetUnits"));
                Assert.Contains("nominal = ", sv.Press("btnGetNominal"));
                Assert.Contains("min     = ", sv.Press("btnGetMin"));
                Assert.Contains("max     = ", sv.Press("btnGetMax"));
            }
        }

        [Fact]
        public void DvListsIdsDumpsInfoAndShowsEachField()
        {
            using (var rig = new Rig())
            {
                var dv = new VarForm(rig, "btnDv", "formDV");
                dv.Select("Temp1");
                Assert.Contains(" 8302 Temp1", dv.Press("btnGetList"));
                Assert.Contains("----- DshDV Class Information -----", dv.Press("btnGetAll"));
                Assert.Contains("vname = Temp1", dv.Press("btnGetName"));
                Assert.Contains("nominal = 25", dv.Press("btnGetNominal"));
                Assert.Contains("min     = 0", dv.Press("btnGetMin"));
                Assert.Contains("max     = 500", dv.Press("btnGetMax"));
                Assert.Contains("fmt   = F4", dv.Press("btnGetFormat"));
                Assert.Contains("size    = 1", dv.Press("btnGetArraySize"));
                Assert.Contains("units = degC", dv.Press("btnGetUnits"));
            }
        }

        [Fact]
        public void VListsEveryVariableDumpsInfoAndShowsEachField()
        {
            using (var rig = new Rig())
            {
                var v = new VarForm(rig, "btnV", "formV");
                v.Select("Temp2");
                string list = v.Press("btnGetList");
                // formV's list is expected to include EC's Int4Test (1027) as well as V_ArrayVar.
                Assert.Contains(" 1027 Int4Test", list);
                Assert.Contains("20113 V_ArrayVar", list);
                Assert.Contains("----- DshV Class Information -----", v.Press("btnGetAll"));
                Assert.Contains("vname = Temp2", v.Press("btnGetName"));
                Assert.Contains("nominal = 25", v.Press("btnGetNominal"));
                Assert.Contains("min     = 0", v.Press("btnGetMin"));
                Assert.Contains("max     = 500", v.Press("btnGetMax"));
                Assert.Contains("fmt   = F8", v.Press("btnGetFormat"));
                Assert.Contains("size    = 1", v.Press("btnGetArraySize"));
                Assert.Contains("units = degC", v.Press("btnGetUnits"));
            }
        }

        // ---- set, get (typed get too) and check against min/max ----

        [Fact]
        public void EcSetsGetsAndChecksAValueAgainstMinMax()
        {
            using (var rig = new Rig())
            {
                var ec = new VarForm(rig, "btnEc", "formEC");
                ec.Select("Int4Test");
                Assert.Contains("set OK", ec.Set("500"));
                string got = ec.Press("btnGetVal");
                Assert.Contains("value   = 500", got);
                Assert.Contains("I4        value = 500", got);
                // Bounds are inclusive: 1000 equals Int4Test's max and passes, 1001 reports val >
                // max, and -1001 falls below min -1000.
                Assert.Contains("min >= val <= max", ec.Check("1000"));
                Assert.Contains("val > max", ec.Check("1001"));
                Assert.Contains("min < val", ec.Check("-1001"));
                // A value that fails the range check is refused by Set as well, as is text that
                // does not parse.
                Assert.Contains("!! set error", ec.Set("1001"));
                Assert.Contains("!! set error", ec.Set("abc"));
                // Unparsable text on Check is expected to report an id error, not a range result.
                Assert.Contains("!! id error", ec.Check("abc"));
                // The refused sets left the earlier 500 in place.
                Assert.Contains("value   = 500", ec.Press("btnGetVal"));
            }
        }

        [Fact]
        public void SvSetsGetsAndRefusesABadFormat()
        {
            using (var rig = new Rig())
            {
                var sv = new VarForm(rig, "btnSv", "formSV");
                sv.Select("SV_I2Test");
                Assert.Contains("set OK", sv.Set("-1234"));
                string got = sv.Press("btnGetVal");
                Assert.Contains("value   = -1234", got);
                // The typed get line shows the format code, here I2, before the value.
                Assert.Contains("I2        value = -1234", got);
                Assert.Contains("min >= val <= max", sv.Check("77"));
                // 40000 does not fit a two-byte signed I2, whose range ends at 32767; x1 is not a
                // number. Neither replaces -1234.
                Assert.Contains("!! set error", sv.Set("40000"));
                Assert.Contains("!! set error", sv.Set("x1"));
                Assert.Contains("value   = -1234", sv.Press("btnGetVal"));
            }
        }

        [Fact]
        public void DvSetsGetsAndChecksAValueAgainstMinMax()
        {
            using (var rig = new Rig())
            {
                var dv = new VarForm(rig, "btnDv", "formDV");
                dv.Select("Temp1");
                // DV's set output echoes the parsed value, val=123.5, as well as the result.
                string set = dv.Set("123.5");
                Assert.Contains("val=123.5", set);
                Assert.Contains("set OK", set);
                string got = dv.Press("btnGetVal");
                Assert.Contains("value   = 123.5", got);
                Assert.Contains("F4        value = 123.5", got);
                // 500.5 is just above max 500 and -0.5 just below min 0; if truncated to 500 or 0,
                // these would pass, so fractions are expected to count.
                Assert.Contains("val > max", dv.Check("500.5"));
                Assert.Contains("min < val", dv.Check("-0.5"));
                Assert.Contains("!! set error", dv.Set("600"));
                Assert.Contains("!! set error", dv.Set("hot"));
                Assert.Contains("value   = 123.5", dv.Press("btnGetVal"));
            }
        }

        [Fact]
        public void VSetsGetsAndChecksAValueAgainstMinMax()
        {
            using (var rig = new Rig())
            {
                var v = new VarForm(rig, "btnV", "formV");
                v.Select("Int2Test");
                // -9999 lies inside the range, while 10001 and -10001 fall outside it on each
                // side.
                Assert.Contains("set OK", v.Set("-9999"));
                string got = v.Press("btnGetVal");
                Assert.Contains("value   = -9999", got);
                Assert.Contains("I2        value = -9999", got);
                Assert.Contains("val > max", v.Check("10001"));
                Assert.Contains("min < val", v.Check("-10001"));
                Assert.Contains("!! set error", v.Set("10001"));
                // 1.5.5 has two decimal points and does not parse.
                Assert.Contains("!! set error", v.Set("1.5.5"));
                Assert.Contains("value   = -9999", v.Press("btnGetVal"));
            }
        }

        [Fact]
        public void BinaryAndBooleanValuesAreSetAndCheckedAsTheirByteValues()
        {
            using (var rig = new Rig())
            {
                var ec = new VarForm(rig, "btnEc", "formEC");
                ec.Select("SpoolEnable");
                // Boolean text TRUE is accepted for SpoolEnable; binary values are typed in hex.
                Assert.Contains("set OK", ec.Set("TRUE"));
                ec.Select("BinTest");
                Assert.Contains("set OK", ec.Set("0x20"));
                // 0x80 (128) is over BinTest's max, while 0x20 (32) was accepted.
                Assert.Contains("val > max", ec.Check("0x80"));
            }
        }

        [Fact]
        public void GetValueListsTheMembersOfAListVariable()
        {
            using (var rig = new Rig())
            {
                var ec = new VarForm(rig, "btnEc", "formEC");
                ec.Select("EC_List1");
                string got = ec.Press("btnGetVal");
                // A list variable's get prints each member with its index, ID and name; its typed
                // value line, marked L, shows the member count, 3.
                Assert.Contains("- LIST items - v count = 3", got);
                Assert.Contains("0. vid = 1025  Int1Test", got);
                Assert.Contains("2. vid = 1027  Int4Test", got);
                Assert.Contains("L         value = 3", got);
            }
        }

        // ---- array tests: get, set the test pattern, resize to 100 and to 0 ----

        [Fact]
        public void EcArrayIsReadWrittenAndResized()
        {
            using (var rig = new Rig())
            {
                var ec = new VarForm(rig, "btnEc", "formEC");
                ec.Select("EC_ArrayVar");
                // Before any write, the contents include the run 1 to 8.
                Assert.Contains("1 2 3 4 5 6 7 8", ec.Press("btnGetArrayVal"));
                // btnChangeSize takes no typed size; the next assertion shows it sets 100
                // elements.
                ec.Press("btnChangeSize");
                Assert.Contains("size    = 100", ec.Press("btnGetArraySize"));
                // The write comes after the resize. The read-back is checked for a row fragment
                // and for 104 spaced on both sides, so 1040 or 2104 would not match.
                Assert.Contains("set OK", ec.Press("btnSetArrayVal"));
                string arr = ec.Press("btnGetArrayVal");
                Assert.Contains("    5 6 7 8", arr);
                Assert.Contains(" 104 ", arr);
                // btnChangeSizeZero shrinks the array to zero elements.
                ec.Press("btnChangeSizeZero");
                Assert.Contains("size    = 0", ec.Press("btnGetArraySize"));
            }
        }

        [Fact]
        public void SvArrayIsReadWrittenAndResized()
        {
            using (var rig = new Rig())
            {
                var sv = new VarForm(rig, "btnSv", "formSV");
                // For SV the array test uses EventsEnabled, whose initial contents include 2 100
                // 200 201.
                sv.Select("EventsEnabled");
                Assert.Contains("2 100 200 201", sv.Press("btnGetArrayVal"));
                sv.Press("btnChangeSize");
                Assert.Contains("size    = 100", sv.Press("btnGetArraySize"));
                Assert.Contains("set OK", sv.Press("btnSetArrayVal"));
                Assert.Contains(" 104 ", sv.Press("btnGetArrayVal"));
                sv.Press("btnChangeSizeZero");
                Assert.Contains("size    = 0", sv.Press("btnGetArraySize"));
            }
        }

        [Fact]
        public void DvArrayIsWrittenByItemSizeAndResized()
        {
            using (var rig = new Rig())
            {
                var dv = new VarForm(rig, "btnDv", "formDV");
                dv.Select("DV_ArrayVar1");
                // DV_ArrayVar1 is written without a resize, and its read-back is expected to
                // include 7 to 14.
                Assert.Contains("set OK", dv.Press("btnSetArrayVal"));
                Assert.Contains("7 8 9 10 11 12 13 14", dv.Press("btnGetArrayVal"));
                // The resize is done on a second variable, and its read-back is expected to
                // contain 108 rather than the 104 seen in the EC, SV and V tests.
                dv.Select("DV_ArrayVar2");
                dv.Press("btnChangeSize");
                Assert.Contains("size    = 100", dv.Press("btnGetArraySize"));
                Assert.Contains("set OK", dv.Press("btnSetArrayVal"));
                Assert.Contains(" 108 ", dv.Press("btnGetArrayVal"));
                dv.Press("btnChangeSizeZero");
                Assert.Contains("size    = 0", dv.Press("btnGetArraySize"));
            }
        }

        [Fact]
        public void VArrayIsReadWrittenAndResized()
        {
            using (var rig = new Rig())
            {
                var v = new VarForm(rig, "btnV", "formV");
                v.Select("V_ArrayVar");
                Assert.Contains("1 2 3 4 5 6 7 8", v.Press("btnGetArrayVal"));
                v.Press("btnChangeSize");
                Assert.Contains("size    = 100", v.Press("btnGetArraySize"));
                Assert.Contains("set OK", v.Press("btnSetArrayVal"));
                Assert.Contains(" 104 ", v.Press("btnGetArrayVal"));
                v.Press("btnChangeSizeZero");
                Assert.Contains("size    = 0", v.Press("btnGetArraySize"));
                // After the size becomes 0, the scalar get reports value 0; the newline makes the
                // match end right after the 0.
                Assert.Contains("value   = 0\n", v.Press("btnGetVal"));
            }
        }

        [Fact]
        public void ArrayValueShowsEachFormatAsItsOwnType()
        {
            using (var rig = new Rig())
            {
                var v = new VarForm(rig, "btnV", "formV");
                // Each pair is a variable and the text written to it: -1 is negative, 65535 is the
                // largest 16-bit unsigned value, 3000000000 exceeds Int32.MaxValue, and
                // 18446744073709551615 equals UInt64.MaxValue.
                foreach (var c in new[] { new[] { "V_I1Test", "-1" }, new[] { "V_U2Test", "65535" }, new[] { "ListVid_1", "3000000000" }, new[] { "V_U8Test", "18446744073709551615" } })
                {
                    v.Select(c[0]);
                    Assert.Contains("set OK", v.Set(c[1]));
                    // The array view must echo the same digits, indented four spaces and followed
                    // by a space, so a value shown in another type's form fails.
                    Assert.Contains("    " + c[1] + " ", v.Press("btnGetArrayVal"));
                }
            }
        }

        [Fact]
        public void ArrayValueOfABinaryVariableIsShownAndAListIsRefused()
        {
            using (var rig = new Rig())
            {
                // Each row holds the main-form button, the form type name, a binary variable and a
                // list variable; every row opens another form in the same rig.
                foreach (var c in new[] { new[] { "btnEc", "formEC", "BinTest", "EC_List1" }, new[] { "btnSv", "formSV", "SV_BinTest", "SV_List0" }, new[] { "btnV", "formV", "V_BinTest", "V_ListVid" } })
                {
                    var v = new VarForm(rig, c[0], c[1]);
                    v.Select(c[2]);
                    // A binary variable's array view starts with a B line ending in a colon,
                    // followed by an indented line.
                    Assert.Contains("    B         value : \n    ", v.Press("btnGetArrayVal"));
                    v.Select(c[3]);
                    // List variables are refused by the array view with this message.
                    Assert.Contains("!! this variable : L or A , no operation", v.Press("btnGetArrayVal"));
                }
            }
        }

        [Fact]
        public void AnIdTypedThatIsNotListedIsRefused()
        {
            using (var rig = new Rig())
            {
                foreach (var c in new[] { new[] { "btnEc", "formEC", "ecid" }, new[] { "btnSv", "formSV", "svid" }, new[] { "btnV", "formV", "vid" } })
                {
                    var v = new VarForm(rig, c[0], c[1]);
                    ((ComboBox)Rig.Field<Control>(v.F, "cbId")).SelectedIndex = -1;   // as typing over the list leaves it
                    v.Type("cbId", "NoSuchVariable");
                    // The refusal names the ID kind of each form, taken from the row's third
                    // entry.
                    Assert.Contains("!! " + c[2] + " invalid", v.Press("btnGetFormat"));
                }
            }
        }

        // ---- list tests: resize the VID list, set all, set one by one, size 0 ----

        [Fact]
        public void EcListVidsAreResizedAndSet()
        {
            using (var rig = new Rig())
            {
                var ec = new VarForm(rig, "btnEc", "formEC");
                ec.Select("EC_ListVid");
                // txtListSize gives the new list length for btnVidListSize; txtVidCount gives how
                // many IDs the set buttons write.
                ec.Type("txtListSize", "8");
                Assert.Contains("resize_L_VidList() OK", ec.Press("btnVidListSize"));
                ec.Type("txtVidCount", "8");
                Assert.Contains("set_L_VidList() OK", ec.Press("btnSetListAll"));
                string got = ec.Press("btnGetVal");
                Assert.Contains("v count = 8", got);
                // After setting 8, entry 0 is expected to be ID 1608 named EC_ListVid_8.
                Assert.Contains("0. vid = 1608  EC_ListVid_8", got);
                Assert.Contains("value = 15808", got);
                ec.Type("txtVidCount", "3");
                // Setting one by one with count 3 on the 8-entry list is expected to succeed.
                Assert.Contains("set_L_VidList() OK", ec.Press("btnSetListOne"));
                Assert.Contains("resize_L_VidListero() OK", ec.Press("btnVidListSizeZero"));
                // After the resize to zero, the get output has no LIST items section at all.
                Assert.DoesNotContain("LIST items", ec.Press("btnGetVal"));
            }
        }

        [Fact]
        public void SvListVidsAreResizedAndSet()
        {
            using (var rig = new Rig())
            {
                var sv = new VarForm(rig, "btnSv", "formSV");
                sv.Select("SV_ListVid");
                sv.Type("txtListSize", "10");
                Assert.Contains("resize_L_VidList() OK", sv.Press("btnVidListSize"));
                sv.Type("txtVidCount", "10");
                Assert.Contains("set_L_VidList() OK", sv.Press("btnSetListAll"));
                string got = sv.Press("btnGetVal");
                Assert.Contains("v count = 10", got);
                // With 10 entries the last index is 9.
                Assert.Contains("9. vid = 20009  ListVid_10", got);
                sv.Type("txtVidCount", "5");
                Assert.Contains("set_L_VidList() OK", sv.Press("btnSetListOne"));
                Assert.Contains("resize_L_VidListero() OK", sv.Press("btnVidListSizeZero"));
                Assert.DoesNotContain("LIST items", sv.Press("btnGetVal"));
            }
        }

        [Fact]
        public void DvListVidsAreResizedAndSet()
        {
            using (var rig = new Rig())
            {
                var dv = new VarForm(rig, "btnDv", "formDV");
                dv.Select("DV_ListVid");
                dv.Type("txtListSize", "8");
                Assert.Contains("resize_L_VidList() OK", dv.Press("btnVidListSize"));
                dv.Type("txtVidCount", "8");
                Assert.Contains("set_L_VidList() OK", dv.Press("btnSetListAll"));
                string got = dv.Press("btnGetVal");
                Assert.Contains("v count = 8", got);
                Assert.Contains("vid = 8608", got);
                dv.Type("txtVidCount", "2");
                Assert.Contains("set_L_VidList() OK", dv.Press("btnSetListOne"));
                Assert.Contains("OK", dv.Press("btnVidListSizeZero"));
                Assert.DoesNotContain("LIST items", dv.Press("btnGetVal"));
            }
        }

        [Fact]
        public void VListVidsAreResizedAndSet()
        {
            using (var rig = new Rig())
            {
                var v = new VarForm(rig, "btnV", "formV");
                v.Select("V_ListVid");
                v.Type("txtListSize", "8");
                Assert.Contains("resize_L_VidList() OK", v.Press("btnVidListSize"));
                v.Type("txtVidCount", "8");
                Assert.Contains("set_L_VidList() OK", v.Press("btnSetListAll"));
                string got = v.Press("btnGetVal");
                Assert.Contains("v count = 8", got);
                Assert.Contains("0. vid = 20007  ListVid_8", got);
                Assert.Contains("value = 15808", got);
                v.Type("txtVidCount", "4");
                Assert.Contains("set_L_VidList() OK", v.Press("btnSetListOne"));
                Assert.Contains("resize_L_VidListero() OK", v.Press("btnVidListSizeZero"));
                Assert.DoesNotContain("LIST items", v.Press("btnGetVal"));
            }
        }

        [Fact]
        public void ListSetBeyondTheListSizeIsRefused()
        {
            using (var rig = new Rig())
            {
                var ec = new VarForm(rig, "btnEc", "formEC");
                ec.Select("EC_ListVid");
                ec.Type("txtListSize", "4");
                Assert.Contains("resize_L_VidList() OK", ec.Press("btnVidListSize"));
                ec.Type("txtVidCount", "5");
                // Five IDs cannot be written into a list resized to 4; the one-by-one set reports
                // i=4, the first index past 0 to 3.
                Assert.Contains("set_L_VidList() error", ec.Press("btnSetListAll"));
                Assert.Contains("set_L_VidList() error  i=4", ec.Press("btnSetListOne"));
            }
        }

        // ---- formV's Vset round ----

        [Fact]
        public void VsetWritesTheFourIdsAHundredTimes()
        {
            using (var rig = new Rig())
            {
                var v = new VarForm(rig, "btnV", "formV");
                // Vset logs one line per round, so finding both i=0 and i=99 checks the first and
                // last of the hundred rounds.
                string log = v.Press("btnVset");
                Assert.Contains("i=0\n", log);
                Assert.Contains("i=99\n", log);
                // The values read back after the rounds are fixed numbers the test expects for
                // LotId and StartTime.
                v.Select("LotId");
                Assert.Contains("value   = 59700", v.Press("btnGetVal"));
                v.Select("StartTime");
                Assert.Contains("value   = 89500", v.Press("btnGetVal"));
            }
        }
    }
}
