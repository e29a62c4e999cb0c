/*
 * Drives formMain through a Rig that holds the window, an engine and a host side. The host side
 * can send messages and wait for the ones the equipment sends. The tests follow the log, lamp
 * colours, button states and the exact host message text through start, enable and disable, the
 * variable group, events, alarms, host requests and the child form buttons. Most waits go through
 * WaitLog, WaitUntil or HostWaitFor, so results produced on callbacks or other threads are awaited
 * rather than read at once.
 */
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using DshEngClass;
using Xunit;

namespace PrinoRix.Tests
{
    public class MainWindowTests
    {
        /// <summary>
        /// Indexes of the variable kinds in cbVSel, used as the kind argument of Choose.
        /// </summary>
        const int X_EC = 0, X_SV = 1, X_DV = 2, X_V = 3;

        static void Choose(Rig rig, int kind, string name)
        {
            // The kind is set first, and cbV is searched afterwards. The name is looked up in
            // whatever cbV holds once the kind is chosen.
            rig.Combo("cbVSel").SelectedIndex = kind;
            rig.Combo("cbV").SelectedIndex = rig.Combo("cbV").Items.IndexOf(name);
        }

        [Fact]
        public void StartsWithProductInfoAndTheLogWindowWritingItsFile()
        {
            using (var rig = new Rig())
            {
                rig.WaitLog("===== DSHEng4 Program Information");
                rig.WaitLog("SN : DshEngClass");
                rig.WaitLog("* engine start OK");
                // Waits for the HSMS lamp to turn Lime and for the start line to reach formLog as
                // well as the main log.
                rig.WaitUntil(() => rig.Ctl("lampHSMS").BackColor == Color.Lime, "HSMS lamp");
                var log = Application.OpenForms.OfType<formLog>().Single();
                rig.WaitUntil(() => Rig.Field<Control>(log, "txtLog").Text.Contains("* engine start OK"), "formLog line");
                rig.Click("btnErase");
                Assert.Equal("", rig.Ctl("txtLog").Text);
            }
            // Reads the file only after the rig is disposed.
            Assert.Contains("* engine start OK", File.ReadAllText("Eng4ClassDemo.log"));
        }

        [Theory]
        [InlineData(0, "U4 44", "U4")]
        [InlineData(2, "U2 42", "U2")]
        public void DataFormatChoiceSetsEveryIdFormat(int choice, string shown, string item)
        {
            // Passes the data format choice to Rig: 0 is expected to give U4 and 2 to give U2.
            using (var rig = new Rig(true, choice))
            {
                foreach (var kind in new[] { " VID  format   = ", " ECID format   = ", " SVID format   = ", " DVID format   = ",
                                             " ALID format   = ", " RPID format   = ", " CEID format   = ", " DATAID format = " })
                    rig.WaitLog(kind + shown);
                // The first S6F11 seen by the host must carry every id item in the chosen format.
                // For choice 2 that is "<L <U2 n> <U2 2> <L <L <U2 10> ...".
                Assert.Matches("^S6F11 W <L <" + item + @" \d+> <" + item + " 2> <L <L <" + item + " 10> <L <U1 2>>>>>$", rig.HostWaitFor("S6F11"));
            }
        }

        [Fact]
        public void StopDisableEnableAndCancelRunWithTheirCallbacks()
        {
            using (var rig = new Rig())
            {
                rig.WaitLog("enable callback() end_status = 0");
                rig.WaitUntil(() => rig.Ctl("btnDisable").Enabled, "Disable offered");
                rig.Click("btnDisable");
                // A disable logs its call result and then its callback, and it leaves the
                // communication lamp DarkGray.
                rig.WaitLog(" disable() ei=0");
                rig.WaitLog("disable callback() end_status = 0");
                Assert.Equal(Color.DarkGray, rig.Ctl("lampComm").BackColor);

                // With the host stopped, a new enable keeps waiting, which leaves time to cancel
                // it. The cancel shows as end_status 1 instead of the 0 seen earlier.
                rig.Host.Stop();
                rig.WaitUntil(() => rig.Ctl("btnEnable").Enabled, "Enable offered");
                rig.Click("btnEnable");
                rig.WaitUntil(() => rig.Ctl("btnCancelEnable").Enabled, "Cancel offered");
                rig.Click("btnCancelEnable");
                rig.WaitLog("enable callback() end_status = 1");

                rig.Click("btnStop");
                // After a stop, only Start is offered again, the variable and form groups are
                // disabled, and the HSMS lamp turns off.
                rig.WaitLog("---- 停止しました。");
                Assert.True(rig.Ctl("btnStart").Enabled);
                Assert.False(rig.Ctl("grpV").Enabled);
                Assert.False(rig.Ctl("grpForm").Enabled);
                rig.WaitUntil(() => rig.Ctl("lampHSMS").BackColor == Color.DarkGray, "HSMS lamp off");
            }
        }

        [Fact]
        public void VariableGroupListsGetsSetsAndRefusesOutOfRange()
        {
            using (var rig = new Rig())
            {
                Choose(rig, X_SV, "ControlState");
                Assert.Equal("1", rig.Ctl("txtVVal").Text);
                rig.Click("btnVList");
                rig.WaitLog(" === SV ID & Name list ===");

                Choose(rig, X_EC, "Int4Test");
                rig.Ctl("txtVVal").Text = "77";
                rig.Click("btnVSet");
                rig.WaitLog("----- Value SET -----\n name  = Int4Test\n value = 77");
                // 1001 is refused with ei=-3, and a following get still reads 77, so the refused
                // value was not stored.
                rig.Ctl("txtVVal").Text = "1001";
                rig.Click("btnVSet");
                rig.WaitLog("!! 設定ｴﾗｰ ei=-3 min, max値を確認をしてください。");
                rig.Click("btnVGet");
                rig.WaitLog("----- Value GET -----\n name  = Int4Test\n value = 77");

                Choose(rig, X_DV, "DV_List1");
                rig.Click("btnGetInfo");
                rig.WaitLog("----- DshDV Class Information -----\n    vname = DV_List1\n    fmt   = L");
                rig.WaitLog("      1. vid = 8304  Temp2");

                Choose(rig, X_V, "Mdln");
                rig.Click("btnGetIntPtr");
                rig.WaitLog("V  value = DEMO01");
            }
        }

        /// <summary>Changes a value while the window waits between its two reads.</summary>
        static void ChangeSoon(uint id, string text)
        {
            // The thread is not joined. After 300 ms it sets the variable by id, converting the
            // text with the variable's own format, and then frees the converted buffer.
            new Thread(() =>
            {
                Thread.Sleep(300);
                var v = new DshV(id);
                var p = DshLib.StringToFormatData(text, v.format);
                v.set_value(p);
                System.Runtime.InteropServices.Marshal.FreeCoTaskMem(p);
            }).Start();
        }

        [Fact]
        public void RefreshAndTypedGetReadTheValueAgain()
        {
            using (var rig = new Rig())
            {
                Choose(rig, X_SV, "ControlState");
                // The id passed must be that of the variable chosen just above, because the
                // expected "value after" is read from that variable.
                ChangeSoon(8194, "3");
                rig.Click("btnRefresh");
                rig.WaitLog("value now   = 1\nvalue after = 3");

                Choose(rig, X_EC, "Int2Test");
                ChangeSoon(1026, "-7");
                rig.Click("btnGetVal");
                rig.WaitLog("value now    = 0\nvalue after  = -7");
            }
        }

        [Fact]
        public void EventAndAlarmGroupsSendWhatTheHostPrints()
        {
            using (var rig = new Rig())
            {
                // Takes the S6F11 sent at start, so the next wait matches the one sent by
                // btnS6F11.
                rig.HostWaitFor("S6F11");       // the communicating event
                rig.Click("btnCEList");
                rig.WaitLog(" === CE ID & Name list ===");
                rig.Combo("cbCE").SelectedIndex = rig.Combo("cbCE").Items.IndexOf("ControlState");
                rig.Click("btnLink");
                rig.WaitLog("  get_content() ei=0");
                rig.WaitLog("  0. rpid = 100  ControlState");
                rig.Click("btnS6F11");
                Assert.EndsWith("<U4 100> <L <L <U4 100> <L <U1 1>>>>>", rig.HostWaitFor("S6F11"));
                rig.WaitLog("  ! S6F11 send Callback() end_status = 0");
                // With send mode 1 the test waits for "ei = 0", and with mode 0 it waits for the
                // callback line.
                rig.Combo("cbSendMode").SelectedIndex = 1;
                rig.Click("btnS6F11");
                rig.HostWaitFor("S6F11");
                rig.WaitLog("    ei = 0");

                rig.Click("btnALList");
                rig.WaitLog(" === AL ID & Name list ===");
                rig.Combo("cbAL").SelectedIndex = 2;
                rig.Click("btnS5F1");
                // The third alarm in cbAL must go out as ALCD 0x83, ALID 102 and its text.
                Assert.Equal("S5F1 W <L <B 0x83> <U4 102> <A \"Pressure 2 low\">>", rig.HostWaitFor("S5F1"));
                rig.Combo("cbSendMode").SelectedIndex = 0;
                rig.Click("btnS5F1");
                rig.HostWaitFor("S5F1");
                rig.WaitLog("  ! S5F1 send Callback() end_status = 0");
            }
        }

        [Fact]
        public void HostMessagesAreAnsweredAsTheCodeComputes()
        {
            using (var rig = new Rig())
            {
                // Each host request must get the reply that the program computes, compared as the
                // whole message text.
                Assert.Equal("S1F2 <L <A \"DEMO01\"> <A \"V01.00\">>", rig.HostSend("S1F1 W"));
                Assert.Equal("S7F4 <B 0x00>", rig.HostSend("S7F3 W <L <A \"PP-2\"> <A \"BODY\">>"));
                rig.WaitLog("ppid");
                Assert.Equal("S10F4 <B 0x00>", rig.HostSend("S10F3 W <L <B 0x00> <A \"to the operator\">>"));
                rig.WaitLog("to the operator");
                // A model name longer than the six characters the program's own S1F2 puts.
                Choose(rig, X_EC, "Mdln");
                rig.Ctl("txtVVal").Text = "DEMO01-B";
                rig.Click("btnVSet");
                // The S1F2 reply carries all eight characters of the model name that was set.
                Assert.Equal("S1F2 <L <A \"DEMO01-B\"> <A \"V01.00\">>", rig.HostSend("S1F1 W"));
                // With the option button pressed, the reply shows DEMO01 again. The finally block
                // sets the option back to 0 so later tests get the plain reply.
                rig.Click("btnS1F1Option");
                try
                {
                    Assert.Equal("S1F2 <L <A \"DEMO01\"> <A \"V01.00\">>", rig.HostSend("S1F1 W"));
                }
                finally { formMain.EngSetS1F1_OPTION(0); }
            }
        }

        [Theory]
        [InlineData("btnEc", typeof(formEC))]
        [InlineData("btnSv", typeof(formSV))]
        [InlineData("btnDv", typeof(formDV))]
        [InlineData("btnV", typeof(formV))]
        [InlineData("btnCE", typeof(formCE))]
        [InlineData("btnAl", typeof(formAL))]
        [InlineData("btnCar", typeof(formCAR))]
        [InlineData("btnSubst", typeof(formSUBST))]
        [InlineData("btnPrj", typeof(formPRJ))]
        [InlineData("btnRcp", typeof(formRCP))]
        [InlineData("btnFpp", typeof(formFPP))]
        [InlineData("btnLimit", typeof(formLIMIT))]
        [InlineData("btnDebug", typeof(formDebug))]
        public void EachButtonOpensItsFormAndIsOfferedAgainWhenItCloses(string button, Type form)
        {
            using (var rig = new Rig())
            {
                rig.Click(button);
                // Matches only the visible form of the expected type. The new form must be owned
                // by formMain, and its button must be disabled while it is open.
                var f = Application.OpenForms.Cast<Form>().Single(x => x.GetType() == form && x.Visible);
                Assert.Same(rig.Form, f.Owner);
                Assert.False(rig.Ctl(button).Enabled);
                f.Close();
                rig.WaitUntil(() => rig.Ctl(button).Enabled, button + " offered again");
            }
        }

        [Fact]
        public void VariableFormLoadsItsIdsFromTheEngine()
        {
            using (var rig = new Rig())
            {
                rig.Click("btnEc");
                var f = Application.OpenForms.OfType<formEC>().Single();
                // The form's id list must hold as many entries as the engine reports for DshEC,
                // with Mdln first.
                Assert.Equal(new DshEC().id_count, f.cbId.Items.Count);
                Assert.Equal("Mdln", f.cbId.Items[0]);
            }
        }

        [Fact]
        public void LogMonitorStartsOnce()
        {
            using (var rig = new Rig(false))
            {
                // Kills any logmon2 already running so the first click has to start it.
                foreach (var p in System.Diagnostics.Process.GetProcessesByName("logmon2")) { p.Kill(); p.WaitForExit(); }
                try
                {
                    // The button name is used exactly as it stands. The second click must log that
                    // logmon2 is already running instead of starting another.
                    rig.Click("ｂｔｎLogMon2");
                    rig.WaitLog(" ! logmon2.exeを起動しました。");
                    rig.WaitUntil(() => System.Diagnostics.Process.GetProcessesByName("logmon2").Length > 0, "logmon2 running");
                    rig.Click("ｂｔｎLogMon2");
                    rig.WaitLog(" ! logmon2.exe は既に動作中です。");
                }
                finally
                {
                    // Kills the process the test started, whatever the assertions did.
                    foreach (var p in System.Diagnostics.Process.GetProcessesByName("logmon2")) p.Kill();
                }
            }
        }
    }
}
