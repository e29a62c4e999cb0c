using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DshEngClass;
using Xunit;

namespace PrinoRix.Tests
{
    /// <summary>
    /// The load, process and unload workers started from formMain's WP button (class_wp_ope), with the host stand-in
    /// sending each message a worker waits for, read on formMonitor, formMain's lamps and the host's output.
    /// </summary>
    public class WpTests : IDisposable
    {
        readonly Rig rig = new Rig();

        public void Dispose()
        {
            rig.Dispose();
            // The workers' states stay in DshWpInfo after they stop; the host-message handlers read them.
            DshWpInfo.set_load_state(DshWpInfo.SOPE_INACTIVE);
            DshWpInfo.set_proc_state(DshWpInfo.SOPE_INACTIVE);
            DshWpInfo.set_unload_state(DshWpInfo.SOPE_INACTIVE);
        }

        static formMonitor Monitor { get { return Application.OpenForms.OfType<formMonitor>().Single(); } }

        static string Mon(string label) { return Rig.Field<Label>(Monitor, label).Text; }

        Color Lamp(string name) { return rig.Ctl(name).BackColor; }

        void WaitLoad(int state) { rig.WaitUntil(() => DshWpInfo.get_load_state() == state, "load state " + state); }

        void WaitProc(DshWpInfo.DSH_STATE state) { rig.WaitUntil(() => DshWpInfo.get_proc_state() == (int)state, "proc state " + state); }

        /// <summary>An S6F11 of that CEID has reached the host.</summary>
        void HostGotEvent(uint ceid)
        {
            string ev = "<U4 " + ceid + "> <L";
            rig.WaitUntil(() => rig.HostLog.ToString().Contains(ev), "event " + ceid);
        }

        int ReadyToLoadCount() { return rig.HostLog.ToString().Split('\n').Count(l => l.Contains("<U4 " + CEID.CE_ReadyToLoad + "> <L")); }

        void Send(string sml) { Assert.DoesNotContain("F0", rig.HostSend(sml)); }

        /// <summary>The host answers what the load worker waits for (S3F17 twice), then what the process worker
        /// waits for (S15F13, S16F11, S14F9, S14F11), each when the worker has reached that wait.</summary>
        void HostLoadsAndProcesses(string carid)
        {
            string proceed = "S3F17 W <L <U4 1> <A \"ProceedWithCarrier\"> <A \"" + carid + "\"> <U1 1> <L>>";
            WaitLoad(DshWpInfo.SOPE_PORT_ASSOCIATED);
            HostGotEvent(CEID.CE_LoadWaitingForHost);
            Send(proceed);
            WaitLoad(DshWpInfo.SOPE_SLOTMAP_VERIFY_END);
            Send(proceed);
            WaitLoad(DshWpInfo.SOPE_LOAD_IDLE);
            HostGotEvent(CEID.CE_SlotMapVerifyOK);

            WaitProc(DshWpInfo.DSH_STATE.DOSE_MAP_WAIT);
            Send("S15F13 W <L <U4 1> <BOOLEAN FALSE> <A \"RCP-WP\"> <L> <A \"body\">>");
            WaitProc(DshWpInfo.DSH_STATE.DOSE_MAP_READY);
            Send("S16F11 W <L <U4 1> <A \"PJ-WP\"> <B 0x0D> <L <L <A \"" + carid + "\"> <L <U1 1>>>> <L <U1 1> <A \"RCP-WP\"> <L>> <BOOLEAN TRUE> <L>>");
            WaitProc(DshWpInfo.DSH_STATE.PRJOB_CREATED);
            Send("S14F9 W <L <A \"EQ\"> <A \"ControlJob\"> <L <L <A \"ObjID\"> <A \"CJ-WP\">>>>");
            rig.WaitUntil(() => Mon("lblCjid") == "CJ-WP", "CJID on the monitor");
            WaitProc(DshWpInfo.DSH_STATE.CJOB_COMPLETED);
            Send("S14F11 W <L <A \"EQ:CJ-WP\"> <L>>");
        }

        [Fact]
        public void OneCycle_LoadsProcessesUnloadsAndStartsTheNextCarrier()
        {
            int count = DshWpInfo.get_wp_count();
            rig.Click("btnWpStart");
            rig.WaitUntil(() => Lamp("lampWpLoad") == Color.Lime, "load lamp on");
            Assert.Equal("ON-LINE", Mon("lblControl"));
            Assert.Equal("AUTO", Mon("lblAccess"));
            HostGotEvent(CEID.CE_ReadyToLoad);

            HostLoadsAndProcesses("CARID_01");
            rig.WaitUntil(() => Lamp("lampWpLoad") == Color.DarkGray, "load lamp off");
            Assert.Equal("RCP-WP", Mon("lblRcpid"));
            Assert.Equal("PJ-WP", Mon("lblPrjid"));

            // The unload worker counts the carrier, shows the cycle time and hands the next carrier to the load worker.
            rig.WaitUntil(() => Mon("lblCount") == (count + 1).ToString(), "completed count");
            Assert.EndsWith(" sec", Mon("lblCycleTime"));
            Assert.Equal(Color.DarkGray, Lamp("lampWpUnload"));
            HostGotEvent(15861u);   // CE_LoadNotAssociated, the last unload event
            rig.WaitUntil(() => Mon("lblCarid") == "CARID_02", "second carrier read");
            WaitLoad(DshWpInfo.SOPE_PORT_ASSOCIATED);

            rig.Click("btnWpStop");
            rig.WaitUntil(() => WpLoad.active_flag == 0 && WpProc.active_flag == 0 && WpUnload.active_flag == 0, "workers stopped");
            Assert.True(((Button)rig.Ctl("btnWpStart")).Enabled);
        }

        [Fact]
        public void EndReservation_EndsTheCycleAfterTheCarrierAndLetsWpStartAgain()
        {
            rig.Click("btnWpStart");
            Rig.Field<Button>(Monitor, "btnEndRsv").PerformClick();
            Assert.Equal(1, DshWpInfo.get_end_reservation());

            HostLoadsAndProcesses("CARID_01");
            rig.WaitLog("---- WP 終了 (終了予約)");
            rig.WaitUntil(() => WpLoad.active_flag == 0 && WpProc.active_flag == 0 && WpUnload.active_flag == 0, "workers stopped");
            Assert.True(((Button)rig.Ctl("btnWpStart")).Enabled);
            Assert.False(((Button)rig.Ctl("btnWpStop")).Enabled);
            Assert.Equal(1, ReadyToLoadCount());

            // Started again, the next carrier is loaded and the reservation can be made again.
            rig.Click("btnWpStart");
            rig.WaitUntil(() => ReadyToLoadCount() == 2, "second ReadyToLoad");
            rig.WaitUntil(() => Rig.Field<Button>(Monitor, "btnEndRsv").Enabled, "end reservation button enabled");
            WaitLoad(DshWpInfo.SOPE_PORT_ASSOCIATED);
            Assert.Equal("CARID_01", Mon("lblCarid"));
        }

        [Fact]
        public void MessagesQueuedWhileTheLoadWorkerIsBusyAreEachTaken()
        {
            rig.Click("btnWpStart");
            HostGotEvent(CEID.CE_ReadyToLoad);          // from here the worker runs its chain up to the wait for the host
            DshWpInfo.send_wp_msg(DshWpInfo.ATTR_LOAD, 0, 0, 0, IntPtr.Zero, IntPtr.Zero);      // a code no state takes
            DshWpInfo.send_wp_msg(DshWpInfo.ATTR_LOAD, DshWpInfo.REQ_MSG_S3F17, 0, 0, IntPtr.Zero, IntPtr.Zero);
            WaitLoad(DshWpInfo.SOPE_SLOTMAP_VERIFY_END);
        }

        [Fact]
        public void RefusedEvent_StopsTheLoadWorker()
        {
            rig.Host.SetReply("S6F11", "<B 1>");
            rig.Click("btnWpStart");
            rig.WaitLog("S6F11 send error CEID = CE_ReadyToLoad");
            rig.WaitUntil(() => WpLoad.active_flag == 0, "load worker ended");
            Assert.Equal(1, WpProc.active_flag);
            Assert.DoesNotContain("<U4 " + CEID.CE_LoadTransferBlocked + "> <L", rig.HostLog.ToString());
        }

        [Fact]
        public void RefusedEvent_StopsTheProcessWorker()
        {
            rig.Click("btnWpStart");
            string proceed = "S3F17 W <L <U4 1> <A \"ProceedWithCarrier\"> <A \"CARID_01\"> <U1 1> <L>>";
            WaitLoad(DshWpInfo.SOPE_PORT_ASSOCIATED);
            Send(proceed);
            WaitLoad(DshWpInfo.SOPE_SLOTMAP_VERIFY_END);
            Send(proceed);
            WaitLoad(DshWpInfo.SOPE_LOAD_IDLE);
            Send("S15F13 W <L <U4 1> <BOOLEAN FALSE> <A \"RCP-WP\"> <L> <A \"body\">>");
            WaitProc(DshWpInfo.DSH_STATE.DOSE_MAP_READY);

            rig.Host.SetReply("S6F11", "<B 1>");
            Send("S16F11 W <L <U4 1> <A \"PJ-WP\"> <B 0x0D> <L> <L <U1 1> <A \"RCP-WP\"> <L>> <BOOLEAN TRUE> <L>>");
            rig.WaitLog("S6F11 send error CEID = CE_PrJobPooled");
            rig.WaitUntil(() => WpProc.active_flag == 0, "process worker ended");
            Assert.Equal((int)DshWpInfo.DSH_STATE.DOSE_MAP_READY, DshWpInfo.get_proc_state());
        }
    }
}
