/*
 * Sends SECS-II host messages, written as SML text, to the running program through the rig's host
 * side. It then checks the reply text, the lines the handlers write to the log, and the engine
 * objects the handlers store. Each test gets a new Rig: Send returns the reply, Shows waits for
 * log lines, and SvInt, SvText and the Dsh* objects read state back. Some tests first send a
 * storing message, then the one that reads, renames or deletes what it stored. The branch tests
 * set reply codes in formAckSet, whose codes last for the whole process, so Dispose restores the
 * defaults before disposing the rig.
 */
using System;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using DshEngClass;
using Xunit;

namespace PrinoRix.Tests
{
    /// <summary>
    /// Host primaries sent by the host stand-in to the running program: the engine hands each to poll, its handler
    /// shows it with its disp_* helper and answers; the reply codes come from formAckSet.
    /// </summary>
    public class HostMessageTests : IDisposable
    {
        /// <summary>
        /// xUnit builds a new instance per test, so every test gets its own rig, and Dispose runs
        /// after each one.
        /// </summary>
        readonly Rig rig = new Rig();

        public void Dispose()
        {
            // formAckSet keeps its codes for the whole process: back to the defaults for the next test.
            var init = typeof(formAckSet).GetMethod("init_ack_data", BindingFlags.NonPublic | BindingFlags.Static);
            typeof(formAckSet).GetField("ack_data", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, init.Invoke(null, null));
            // The rig is disposed last, after the codes are reset.
            rig.Dispose();
        }

        /// <summary>
        /// Returns the reply as SML text in the same form the asserts compare against.
        /// </summary>
        string Send(string sml) { return rig.HostSend(sml); }

        /// <summary>
        /// Waits for each line in turn, in the order given.
        /// </summary>
        void Shows(params string[] lines) { foreach (var l in lines) rig.WaitLog(l); }

        static int SvInt(uint id)
        {
            // The byte overload of get_value is used, so the value is read as one byte; a negative
            // return fails the test.
            var sv = new DshSV(id);
            byte v;
            Assert.True(sv.get_value(out v) >= 0);
            return v;
        }

        static string SvText(uint id)
        {
            // The string overload of get_value, used for the text variables 8207 and 8208.
            var sv = new DshSV(id);
            string v;
            Assert.True(sv.get_value(out v) >= 0);
            return v;
        }

        /// <summary>
        /// These bodies are shared: each is sent alone in its own test, first in the tests that
        /// read it back, and again among the formAckSet cases.
        /// </summary>
        const string S7F3 = "S7F3 W <L <A \"PP-1\"> <A \"STEP1 STEP2\">>";
        /// <summary>
        /// The formatted program carries two codes, C1 with two U4 parameters and C2 with one text
        /// parameter; S7F25 must return it unchanged.
        /// </summary>
        const string S7F23 = "S7F23 W <L <A \"FPP-1\"> <A \"MDL\"> <A \"REV\"> <L <L <A \"C1\"> <L <U4 1> <U4 2>>> <L <A \"C2\"> <L <A \"x\">>>>>";
        /// <summary>
        /// ObjID names the job CJ1 and CarrierInputSpec lists two carriers, so the stored job has
        /// two attributes.
        /// </summary>
        const string S14F9 = "S14F9 W <L <A \"EQ\"> <A \"ControlJob\"> <L <L <A \"ObjID\"> <A \"CJ1\">> <L <A \"CarrierInputSpec\"> <L <A \"CAR01\"> <A \"CAR02\">>>>>";
        const string S15F13 = "S15F13 W <L <U4 1> <BOOLEAN FALSE> <A \"RCP1\"> <L <L <A \"A1\"> <U4 1>> <L <A \"A2\"> <A \"v\">>> <A \"body text\">>";
        /// <summary>
        /// Defines process job PJ1 for carrier CAR1; its last list of two U4 values makes the
        /// handler show ceid_count = 2.
        /// </summary>
        const string S16F11 = "S16F11 W <L <U4 1> <A \"PJ1\"> <B 0x0D> <L <L <A \"CAR1\"> <L <U1 1> <U1 2>>>> <L <U1 1> <A \"RCP1\"> <L>> <BOOLEAN TRUE> <L <U4 1> <U4 2>>>";

        // ---------------- one message each ----------------

        [Fact]
        public void S1F15_GoesOffline()
        {
            Assert.Equal("S1F16 <B 0x00>", Send("S1F15 W"));
            Shows(" S1F15 : Offline Request");
            // After the offline request, SV 8194 reads 0; S1F17 below sets it back to 1.
            Assert.Equal(0, SvInt(8194));
        }

        [Fact]
        public void S1F17_GoesOnline()
        {
            // Goes offline first, so the online request starts from the state S1F15 leaves.
            Send("S1F15 W");
            Assert.Equal("S1F18 <B 0x00>", Send("S1F17 W"));
            Shows(" S1F17 : Online Request");
            Assert.Equal(1, SvInt(8194));
        }

        [Fact]
        public void S2F23_ShowsAndStartsTheTrace()
        {
            // Trace TR1 takes two samples of SVs 8192 and 8193. After the S2F24 reply the program
            // sends an S6F1 naming TR1, which HostWaitFor waits for.
            Assert.Equal("S2F24 <B 0x00>", Send("S2F23 W <L <A \"TR1\"> <A \"000001\"> <U4 2> <U4 1> <L <U4 8192> <U4 8193>>>"));
            Shows("traceid      = TR1", "total_sample = 2", " 8192  ", " 8193  ");
            Assert.Contains("<A \"TR1\">", rig.HostWaitFor("S6F1"));
        }

        [Fact]
        public void S2F41_ShowsTheCommandAndItsParameters()
        {
            Assert.Equal("S2F42 <L <B 0x00> <L>>", Send("S2F41 W <L <A \"START\"> <L <L <A \"PORT\"> <U1 1>> <L <A \"LOT\"> <A \"LOT1\">>>>"));
            Shows("rcmd       = START", "0. cp name = PORT", "1. cp name = LOT", "cp val  = LOT1");
        }

        [Fact]
        public void S2F43_SetsAndShowsTheSpooledFunctions()
        {
            // Stream 5 with functions 1 and 3, and stream 6 with function 11. The log numbers
            // functions from 0, so S5F3 is entry 1.
            Assert.Equal("S2F44 <L <B 0x00> <L>>", Send("S2F43 W <L <L <U1 5> <L <U1 1> <U1 3>>> <L <U1 6> <L <U1 11>>>>"));
            Shows("stream  = S5", "1. S5F3", "stream  = S6", "0. S6F11");
        }

        [Fact]
        public void S2F45_ShowsAndKeepsTheLimits()
        {
            // Limits for variable 1027 (ids 1 and 2) and 1026 (id 1). The log lines checked
            // include limit 2's upper deadband 300 for 1027 and the lower 5 for 1026.
            Assert.Equal("S2F46 <L <B 0x00> <L>>", Send("S2F45 W <L <U4 1> <L <L <U4 1027> <L <L <U1 1> <I4 100> <I4 50>> <L <U1 2> <I4 300> <I4 200>>>> <L <U4 1026> <L <L <U1 1> <I2 10> <I2 5>>>>>>"));
            Shows("vid            = 1027", "upperdb  = 300", "vid            = 1026", "lowerdb  = 5");
            var l = new DshLimit();
            // get returning 0 loads the limits of 1027; id_list then holds its limit ids 1 and 2
            // in its first count entries.
            Assert.Equal(0, l.get(1027u));
            Assert.Equal(new[] { 1, 2 }, l.id_list.Take(l.count));
        }

        [Fact]
        public void S2F49_ShowsTheCommandWithAListParameter()
        {
            Assert.Equal("S2F50 <L <B 0x00> <L>>", Send("S2F49 W <L <U4 1> <A \"OBJ\"> <A \"PP-SELECT\"> <L <L <A \"PPID\"> <A \"P1\">> <L <A \"LOTS\"> <L <A \"L1\"> <A \"L2\">>>>>"));
            // The list value LOTS is shown with a multi data count and its items numbered from 0,
            // so L2 is item 1.
            Shows("command    = PP-SELECT", "cpname = PPID", "multi data count = 2", "1, cpval  = L2");
        }

        [Fact]
        public void S3F17_ProceedWithCarrier_StoresTheCarrierAndItsSubstrates()
        {
            // Carrier CAR01 has capacity 2 and a content map of two lot and substrate pairs,
            // LOT1/W1 and LOT2/W2.
            Assert.Equal("S3F18 <L <U1 0> <L>>", Send("S3F17 W <L <U4 1> <A \"ProceedWithCarrier\"> <A \"CAR01\"> <U1 1> <L <L <A \"Capacity\"> <U1 2>> <L <A \"SlotMap\"> <L <U1 3> <U1 3>>> <L <A \"ContentMap\"> <L <L <A \"LOT1\"> <A \"W1\">> <L <A \"LOT2\"> <A \"W2\">>>>>>"));
            Shows("action    = ProceedWithCarrier", "1. slotid   =3", "1. lotid   = LOT2", "substid = W2", "  s3f17 carid=CAR01");
            var car = new DshCar("CAR01");
            // The stored carrier keeps one slot per content entry, in order, and W2 is stored with
            // lot LOT2.
            Assert.Equal(2, car.slot_count);
            Assert.Equal(new[] { "W1", "W2" }, car.slot_list.Take(2).Select(s => s.mid));
            Assert.Equal("LOT2", new DshSubst("W2").lot_id);
            // SVs 8207 and 8208 take the first pair, LOT1 and W1.
            Assert.Equal("LOT1", SvText(8207));
            Assert.Equal("W1", SvText(8208));
        }

        [Fact]
        public void S3F23_ShowsThePortGroupAction()
        {
            Assert.Equal("S3F24 <L <U1 0> <L>>", Send("S3F23 W <L <A \"InService\"> <A \"GRP1\"> <L <L <A \"P1\"> <U1 1>> <L <A \"P2\"> <A \"x\">>>>"));
            Shows("action     = InService", "group name = GRP1", "1. para name = P2", "para val  = x");
        }

        [Fact]
        public void S3F25_ShowsThePortAction()
        {
            Assert.Equal("S3F26 <L <U1 0> <L>>", Send("S3F25 W <L <A \"OutOfService\"> <U1 2> <L <L <A \"P1\"> <U1 7>> <L <A \"P2\"> <U1 8>>>>"));
            Shows("action     = OutOfService", "port       = 2", "para val  = 7", "para val  = 8");
        }

        [Fact]
        public void S3F27_SetsTheAccessModeOfEachPort()
        {
            // Access mode 1 for ports 1 and 2; afterwards SVs 8221 and 8222 each read 1.
            Assert.Equal("S3F28 <L <U1 0> <L>>", Send("S3F27 W <L <U1 1> <L <U1 1> <U1 2>>>"));
            Shows("mode       = 1", "port count = 2", "1. port = 2");
            Assert.Equal(1, SvInt(8221));
            Assert.Equal(1, SvInt(8222));
        }

        [Fact]
        public void S7F1_ShowsTheInquire()
        {
            Assert.Equal("S7F2 <B 0x00>", Send("S7F1 W <L <A \"PP-9\"> <U4 1234>>"));
            Shows("ppid   = PP-9", "length = 1234");
        }

        [Fact]
        public void S7F3_ShowsAndStoresTheProgram()
        {
            Assert.Equal("S7F4 <B 0x00>", Send(S7F3));
            Shows("ppid    = PP-1", "ppbody  = STEP1 STEP2");
        }

        [Fact]
        public void S7F5_ReadsBackWhatS7F3Stored()
        {
            Send(S7F3);
            // S7F5 finds PP-1 only because S7F3 stored it earlier in this test.
            Assert.Equal("S7F6 <L <A \"PP-1\"> <A \"STEP1 STEP2\">>", Send("S7F5 W <A \"PP-1\">"));
            Shows(" S7F5 : Process Program Rcvd ");
        }

        [Fact]
        public void S7F23_ShowsAndStoresTheFormattedProgram()
        {
            Assert.Equal("S7F24 <B 0x00>", Send(S7F23));
            Shows("id         = FPP-1", "mdln       = MDL", "1. ccode  = C2", "1. ppara = 2");
        }

        [Fact]
        public void S7F25_ReadsBackWhatS7F23Stored()
        {
            Send(S7F23);
            // The stored program comes back exactly as sent, including the mixed U4 and text
            // parameters.
            Assert.Equal("S7F26 <L <A \"FPP-1\"> <A \"MDL\"> <A \"REV\"> <L <L <A \"C1\"> <L <U4 1> <U4 2>>> <L <A \"C2\"> <L <A \"x\">>>>>",
                         Send("S7F25 W <A \"FPP-1\">"));
            Shows("fppid   = FPP-1");
        }

        [Fact]
        public void S10F3_ShowsTheTerminalText()
        {
            Assert.Equal("S10F4 <B 0x00>", Send("S10F3 W <L <B 1> <A \"hello operator\">>"));
            Shows("text  = hello operator");
        }

        [Fact]
        public void S10F5_ShowsEachLine()
        {
            Assert.Equal("S10F6 <B 0x00>", Send("S10F5 W <L <B 1> <L <A \"line1\"> <A \"line2\">>>"));
            Shows("count = 2", "0. line1", "1. line2");
        }

        [Fact]
        public void S14F9_ShowsAndStoresTheControlJob()
        {
            // The reply echoes the object spec and the attributes, followed by ack 0 and no
            // errors.
            Assert.Equal("S14F10 <L <A \"EQ\"> <L <L <A \"ObjID\"> <A \"CJ1\">> <L <A \"CarrierInputSpec\"> <L <A \"CAR01\"> <A \"CAR02\">>>> <L <U1 0> <L>>>", Send(S14F9));
            Shows("objid      = CJ1", "1. attrid  = CarrierInputSpec", "1. CAR02");
            // Both attributes, ObjID and CarrierInputSpec, were kept for CJ1.
            Assert.Equal(2, new DshCj("CJ1").attr_count);
            // A second job whose PauseEvent holds event 200.
            Send("S14F9 W <L <A \"EQ\"> <A \"ControlJob\"> <L <L <A \"ObjID\"> <A \"CJ2\">> <L <A \"PauseEvent\"> <L <U4 200>>>>>");
            Shows("0. 200  AlarmOn");                                   // each pause event by its own name
        }

        [Fact]
        public void S14F11_DeletesTheControlJobS14F9Created()
        {
            Send(S14F9);
            // EQ:CJ1 joins S14F9's object spec EQ with job id CJ1; after the deletion CJ1 has no
            // attributes.
            Assert.Equal("S14F12 <L <L> <L <U1 0> <L>>>", Send("S14F11 W <L <A \"EQ:CJ1\"> <L>>"));
            Shows("  S14F11 : Delete Object Request(Cj)", "objspec    = EQ:CJ1");
            Assert.Equal(0, new DshCj("CJ1").attr_count);
        }

        [Fact]
        public void S15F3_ShowsTheNamespaceAction()
        {
            Assert.Equal("S15F4 <L <U1 0> <L>>", Send("S15F3 W <L <A \"RCP1\"> <U1 1>>"));
            Shows("id        = RCP1", "cmd       = 1");
        }

        [Fact]
        public void S15F5_RenamesTheRecipeS15F13Created()
        {
            Send(S15F13);
            Assert.Equal("S15F6 <L <U1 0> <L>>", Send("S15F5 W <L <A \"RCP1\"> <A \"RCP2\">>"));
            Shows("new id    = RCP2");
            // The body moves with the rename: RCP2 has it, and RCP1 reads as an empty body.
            Assert.Equal("body text", new DshRecipe("RCP2").rcpbody);
            Assert.Equal("", new DshRecipe("RCP1").rcpbody);
        }

        [Fact]
        public void S15F13_ShowsAndStoresTheRecipe()
        {
            // The reply echoes the recipe id and its attributes before ack 0.
            Assert.Equal("S15F14 <L <A \"RCP1\"> <L <L <A \"A1\"> <U4 1>> <L <A \"A2\"> <A \"v\">>> <L <U1 0> <L>>>", Send(S15F13));
            Shows("rcpbody   = body text", "1. attr name  = A2");
            Assert.Equal("body text", new DshRecipe("RCP1").rcpbody);
        }

        [Fact]
        public void S15F17_ShowsTheRetrieve()
        {
            Assert.Equal("S15F18 <L <L> <A \"STEP1 STEP2\"> <L> <L <U1 0> <L>>>", Send("S15F17 W <L <A \"RCP1\"> <U1 3>>"));      // the body of rcp_body
            Shows("id      = RCP1", "seccode = 3");
        }

        [Fact]
        public void S16F5_ShowsTheJobCommand()
        {
            // BOOLEAN TRUE with an empty error list is the accepted form shared by these S16
            // replies.
            Assert.Equal("S16F6 <L <A \"PJ1\"> <L <BOOLEAN TRUE> <L>>>", Send("S16F5 W <L <U4 1> <A \"PJ1\"> <A \"ABORT\"> <L <L <A \"P\"> <U1 1>> <L <A \"Q\"> <A \"q\">>>>"));
            Shows("command  = ABORT", "cp count = 2", "cpval  = q");
        }

        [Fact]
        public void S16F11_ShowsAndStoresTheProcessJob()
        {
            Assert.Equal("S16F12 <L <A \"PJ1\"> <L <BOOLEAN TRUE> <L>>>", Send(S16F11));
            Shows("prjid          = PJ1", "0. CAR1", "rcpid          = RCP1", "ceid_count     = 2");
            // get returns 0 for a job it finds.
            Assert.Equal(0, new DshPrj().get("PJ1"));
        }

        [Fact]
        public void S16F15_ShowsEachJob()
        {
            // Two jobs: the second has the single material M3 and a FALSE flag, and both ids come
            // back in the reply's first list.
            Assert.Equal("S16F16 <L <L <A \"PJ2\"> <A \"PJ3\">> <L <BOOLEAN TRUE> <L>>>",
                Send("S16F15 W <L <U4 1> <L <L <A \"PJ2\"> <B 0x0E> <L <A \"M1\"> <A \"M2\">> <L <U1 1> <A \"RCP1\"> <L>> <BOOLEAN TRUE> <L>> <L <A \"PJ3\"> <B 0x0E> <L <A \"M3\">> <L <U1 1> <A \"RCP1\"> <L>> <BOOLEAN FALSE> <L>>>>"));
            Shows("prj count = 2", "prjid          = PJ2", "1. M2", "prjid          = PJ3");
        }

        [Fact]
        public void S16F17_DeletesTheJobS16F11CreatedAndListsTheUnknown()
        {
            Send(S16F11);
            // PJ1 is deleted and listed. PJX is unknown, so the ack turns FALSE with error code 1
            // naming PJX.
            Assert.Equal("S16F18 <L <L <A \"PJ1\">> <L <BOOLEAN FALSE> <L <L <U4 1> <A \"PJX\">>>>>", Send("S16F17 W <L <A \"PJ1\"> <A \"PJX\">>"));
            Shows("id count = 2", "1. PJX");
            // A nonzero get means PJ1 is no longer found.
            Assert.NotEqual(0, new DshPrj().get("PJ1"));
        }

        [Fact]
        public void S16F27_ShowsTheControlJobCommand()
        {
            Assert.Equal("S16F28 <L <BOOLEAN TRUE> <L>>", Send("S16F27 W <L <A \"CJ1\"> <U1 3> <L <A \"P\"> <U1 2>>>"));
            Shows("cjid    = CJ1", "cmd     = 3", "cpname = P");
        }

        // ---------------- branches ----------------

        /// <summary>Sets one row of formAckSet as the operator does: the form opened from formMain's button.</summary>
        void SetAck(int row, int code)
        {
            // Reuses the formAckSet window when earlier calls left it open, so a run of cases
            // opens it only once.
            var f = Application.OpenForms.OfType<formAckSet>().FirstOrDefault();
            if (f == null)
            {
                // Opened the operator's way, through formMain's btnAckSet button.
                rig.Click("btnAckSet");
                f = Application.OpenForms.OfType<formAckSet>().Single();
            }
            // Each NumericUpDown's Tag holds its row number, and Single fails the test if no
            // spinner or several carry that row. Setting Value is expected to change the
            // process-wide code the next reply uses.
            f.Controls.OfType<NumericUpDown>().Single(n => (int)n.Tag == row).Value = code;
        }

        /// <summary>Each request kind answered with the code chosen in formAckSet (0 on the S16 ACKA rows, where 1 is the
        /// accepted default), with the errors its handler adds for it.</summary>
        [Fact]
        public void CodeChosenInFormAckSet_IsAnsweredWithTheHandlersErrors()
        {
            // Each case names the formAckSet row, the code set on it, the message and the full
            // expected reply. The reply includes the fixed error entries each handler appends when
            // the code is not its accepted one. S14F9 and S14F11 share row 14.
            var cases = new[]
            {
                new { row = 0, code = 2, msg = "S1F15 W", reply = "S1F16 <B 0x02>" },
                new { row = 1, code = 2, msg = "S1F17 W", reply = "S1F18 <B 0x02>" },
                new { row = 2, code = 2, msg = "S2F23 W <L <A \"TR1\"> <A \"000001\"> <U4 0> <U4 1> <L <U4 8192>>>", reply = "S2F24 <B 0x02>" },
                new { row = 3, code = 2, msg = "S2F41 W <L <A \"START\"> <L <L <A \"PORT\"> <U1 1>>>>", reply = "S2F42 <L <B 0x02> <L <L <A \"PORT\"> <B 0x01>> <L <A \"?????\"> <B 0x02>> <L <A \"?????\"> <B 0x03>>>>" },
                new { row = 4, code = 2, msg = "S2F43 W <L <L <U1 5> <L <U1 1> <U1 3>>> <L <U1 6> <L>>>", reply = "S2F44 <L <B 0x02> <L <L <U1 5> <B 0x01> <L <U1 1> <U1 3>>> <L <U1 6> <B 0x01> <L>>>>" },
                new { row = 5, code = 2, msg = "S2F45 W <L <U4 1> <L <L <U4 1027> <L <L <U1 1> <I4 100> <I4 50>>>>>>", reply = "S2F46 <L <B 0x02> <L>>" },
                new { row = 6, code = 2, msg = "S2F49 W <L <U4 1> <A \"OBJ\"> <A \"GO\"> <L <L <A \"A\"> <U1 1>> <L <A \"B\"> <U1 2>>>>", reply = "S2F50 <L <B 0x02> <L <L <A \"A\"> <B 0x02>> <L <A \"B\"> <B 0x03>>>>" },
                new { row = 7, code = 2, msg = "S3F17 W <L <U4 1> <A \"CarrierIn\"> <A \"CAR02\"> <U1 1> <L>>", reply = "S3F18 <L <U1 2> <L <L <U4 1> <A \"err_text0\">> <L <U4 3> <A \"err_text1\">> <L <U4 5> <A \"err_text2\">>>>" },
                new { row = 8, code = 2, msg = "S3F23 W <L <A \"InService\"> <A \"GRP1\"> <L>>", reply = "S3F24 <L <U1 2> <L <L <U4 3> <A \"ErrText-0\">>>>" },
                new { row = 9, code = 2, msg = "S3F25 W <L <A \"InService\"> <U1 1> <L>>", reply = "S3F26 <L <U1 2> <L <L <U4 3> <A \"ErrText-0\">>>>" },
                new { row = 10, code = 2, msg = "S3F27 W <L <U1 1> <L <U1 1>>>", reply = "S3F28 <L <U1 2> <L <L <U1 1> <U4 3> <A \"ErrText-0\">>>>" },
                new { row = 12, code = 2, msg = S7F3, reply = "S7F4 <B 0x02>" },
                new { row = 13, code = 2, msg = S7F23, reply = "S7F24 <B 0x02>" },
                new { row = 14, code = 2, msg = S14F9, reply = "S14F10 <L <A \"EQ\"> <L <L <A \"ObjID\"> <A \"CJ1\">> <L <A \"CarrierInputSpec\"> <L <A \"CAR01\"> <A \"CAR02\">>>> <L <U1 2> <L <L <U4 1> <A \"errtext-0\">> <L <U4 4> <A \"errtext-1\">> <L <U4 7> <A \"errtext-2\">> <L <U4 10> <A \"errtext-3\">> <L <U4 13> <A \"errtext-4\">>>>>" },
                new { row = 14, code = 2, msg = "S14F11 W <L <A \"EQ:CJ1\"> <L>>", reply = "S14F12 <L <L> <L <U1 2> <L <L <U4 1> <A \"errtext-0\">> <L <U4 4> <A \"errtext-1\">> <L <U4 7> <A \"errtext-2\">> <L <U4 10> <A \"errtext-3\">> <L <U4 13> <A \"errtext-4\">>>>>" },
                new { row = 15, code = 2, msg = S15F13, reply = "S15F14 <L <A \"RCP1\"> <L <L <A \"A1\"> <U4 1>> <L <A \"A2\"> <A \"v\">>> <L <U1 2> <L <L <U4 2> <A \"err_text-0\">> <L <U4 3> <A \"err_text-1\">> <L <U4 4> <A \"err_text-2\">>>>>" },
                new { row = 16, code = 2, msg = "S15F3 W <L <A \"RCP1\"> <U1 1>>", reply = "S15F4 <L <U1 2> <L <L <U4 5> <A \"errtext-0\">> <L <U4 7> <A \"errtext-1\">>>>" },
                new { row = 17, code = 2, msg = "S15F5 W <L <A \"RCP1\"> <A \"RCP2\">>", reply = "S15F6 <L <U1 2> <L <L <U4 2> <A \"err_text-0\">> <L <U4 3> <A \"err_text-1\">> <L <U4 4> <A \"err_text-2\">>>>" },
                new { row = 18, code = 0, msg = S16F11, reply = "S16F12 <L <A \"PJ1\"> <L <BOOLEAN FALSE> <L <L <U4 3> <A \"errtext-0\">> <L <U4 4> <A \"errtext-1\">> <L <U4 5> <A \"errtext-2\">>>>>" },
                new { row = 19, code = 0, msg = "S16F15 W <L <U4 1> <L <L <A \"PJ2\"> <B 0x0E> <L <A \"M1\">> <L <U1 1> <A \"RCP1\"> <L>> <BOOLEAN TRUE> <L>>>>", reply = "S16F16 <L <L <A \"PJ2\">> <L <BOOLEAN FALSE> <L <L <U4 3> <A \"errtext-0\">> <L <U4 4> <A \"errtext-1\">> <L <U4 5> <A \"errtext-2\">> <L <U4 6> <A \"errtext-3\">> <L <U4 7> <A \"errtext-4\">>>>>" },
                new { row = 20, code = 0, msg = "S16F17 W <L <A \"PJ1\">>", reply = "S16F18 <L <L <A \"PJ1\">> <L <BOOLEAN FALSE> <L <L <U4 5> <A \"TestError\">>>>>" },
                new { row = 21, code = 0, msg = "S16F5 W <L <U4 1> <A \"PJ1\"> <A \"ABORT\"> <L>>", reply = "S16F6 <L <A \"PJ1\"> <L <BOOLEAN FALSE> <L <L <U4 1> <A \"err_text-0\">> <L <U4 2> <A \"err_text-1\">>>>>" },
                new { row = 25, code = 0, msg = "S16F27 W <L <A \"CJ1\"> <U1 1> <L>>", reply = "S16F28 <L <BOOLEAN FALSE> <L <U4 1> <A \"errtext\">>>" },
            };
            // Mismatches are collected rather than asserted one at a time, so a single run reports
            // every wrong reply.
            var wrong = new System.Collections.Generic.List<string>();
            foreach (var c in cases)
            {
                // The form stays open across the loop, so earlier codes remain set. Each message
                // reads only its own row, and row 14 is set to the same 2 twice.
                SetAck(c.row, c.code);
                string reply = Send(c.msg);
                if (reply != c.reply) wrong.Add(c.msg + "\n  expected " + c.reply + "\n  got      " + reply);
            }
            // The failure text lists each message with its expected and its received reply.
            Assert.True(wrong.Count == 0, string.Join("\n", wrong));
        }

        [Fact]
        public void S3F17_UnknownCarrierActionIsRefused()
        {
            // Teleport is an action the handler does not know. It is answered with ack 1 and the
            // same three error entries that the row-7, code-2 case gets.
            Assert.Equal("S3F18 <L <U1 1> <L <L <U4 1> <A \"err_text0\">> <L <U4 3> <A \"err_text1\">> <L <U4 5> <A \"err_text2\">>>>",
                Send("S3F17 W <L <U4 1> <A \"Teleport\"> <A \"CAR01\"> <U1 1> <L>>"));
            Shows("  ??? action 不明");
        }

        /// <summary>A body not of the message's layout takes each handler's decode-error path.</summary>
        [Fact]
        public void MalformedBody_IsAnsweredByTheDecodeErrorPath()
        {
            // An empty log marks cases where no log line is awaited. The codes differ by handler:
            // B 0x01 for S2F23, B 0x05 for S2F49, U1 1 for S3F17, and U1 5 for S3F23 to S3F27, S14
            // and S15.
            var cases = new[]
            {
                new { msg = "S2F23 W <L <A \"TR1\">>", reply = "S2F24 <B 0x01>", log = "!!!! S2F23 Decode Error" },
                new { msg = "S2F41 W <A \"START\">", reply = "S2F42 <L <B 0x01> <L>>", log = "!! S2F41 decode error" },
                new { msg = "S2F43 W <L <U1 5>>", reply = "S2F44 <L <B 0x01> <L>>", log = "" },
                new { msg = "S2F45 W <L <U4 1>>", reply = "S2F46 <L <B 0x01> <L>>", log = "!! S2F45 decode error" },
                new { msg = "S2F49 W <L <A \"GO\">>", reply = "S2F50 <L <B 0x05> <L>>", log = "" },
                new { msg = "S3F17 W <L <U4 1> <A \"ProceedWithCarrier\"> <A \"CAR01\"> <U1 1> <A \"x\">>", reply = "S3F18 <L <U1 1> <L <L <U4 99> <A \"Msg Format Error\">>>>", log = "" },
                new { msg = "S3F23 W <L>", reply = "S3F24 <L <U1 5> <L <L <U4 3> <A \"DecodeError\">>>>", log = "" },
                new { msg = "S3F25 W <L>", reply = "S3F26 <L <U1 5> <L <L <U4 3> <A \"DecodeError\">>>>", log = "" },
                new { msg = "S3F27 W <L>", reply = "S3F28 <L <U1 5> <L <L <U1 0> <U4 3> <A \"DecodeError\">>>>", log = "" },
                new { msg = "S7F1 W <A \"PP\">", reply = "S7F2 <B 0x01>", log = "" },
                new { msg = "S7F3 W <A \"PP\">", reply = "S7F4 <B 0x01>", log = "" },
                new { msg = "S7F5 W <L>", reply = "S7F6 <L>", log = "" },
                new { msg = "S7F23 W <L>", reply = "S7F24 <B 0x01>", log = "" },
                new { msg = "S7F25 W <L>", reply = "S7F26 <L>", log = "" },
                new { msg = "S10F3 W <A \"hello\">", reply = "S10F4 <B 0x01>", log = "" },
                new { msg = "S10F5 W <L <B 1> <A \"x\">>", reply = "S10F6 <B 0x01>", log = "" },
                new { msg = "S14F9 W <L>", reply = "S14F10 <L <A \"\"> <L> <L <U1 5> <L>>>", log = "" },
                new { msg = "S14F11 W <L>", reply = "S14F12 <L <L> <L <U1 5> <L>>>", log = "" },
                new { msg = "S15F3 W <L>", reply = "S15F4 <L <U1 5> <L <L <U4 5> <A \"errtext-0\">>>>", log = "" },
                new { msg = "S15F5 W <L>", reply = "S15F6 <L <U1 5> <L <L <U4 2> <A \"err_text-0\">>>>", log = "!! S15F5 decode error" },
                new { msg = "S15F13 W <L>", reply = "S15F14 <L <A \"\"> <L> <L <U1 5> <L <L <U4 2> <A \"err_text-0\">>>>>", log = "" },
                new { msg = "S15F17 W <L>", reply = "S15F18 <L <L> <A \"STEP1 STEP2\"> <L> <L <U1 5> <L <L <U4 2> <A \"err_text-0\">>>>>", log = "" },
                new { msg = "S16F5 W <L>", reply = "S16F6 <L <A \"\"> <L <BOOLEAN FALSE> <L <L <U4 5> <A \"decode error\">>>>>", log = "" },
                new { msg = "S16F11 W <L>", reply = "S16F12 <L <A \"    \"> <L <BOOLEAN FALSE> <L <L <U4 5> <A \"S16F11 decode error\">>>>>", log = "" },
                new { msg = "S16F15 W <L>", reply = "S16F16 <L <L <A \"    \">> <L <BOOLEAN FALSE> <L <L <U4 5> <A \"Decode Error\">>>>>", log = "!! S16F15 decode error" },
                new { msg = "S16F17 W <A \"PJ1\">", reply = "S16F18 <L <L> <L <BOOLEAN FALSE> <L <L <U4 5> <A \"decode error\">>>>>", log = "!! S16F17 decode error" },
                new { msg = "S16F27 W <L>", reply = "S16F28 <L <BOOLEAN FALSE> <L <U4 5> <A \"decode error\">>>", log = "" },
            };
            var wrong = new System.Collections.Generic.List<string>();
            foreach (var c in cases)
            {
                // Every case is sent to the same program, one after another.
                string reply = Send(c.msg);
                if (reply != c.reply) wrong.Add(c.msg + "\n  expected " + c.reply + "\n  got      " + reply);
                // Waits for the handler's decode-error line only where the case gives one.
                if (c.log != "") Shows(c.log);
            }
            Assert.True(wrong.Count == 0, string.Join("\n", wrong));
        }
    }
}
