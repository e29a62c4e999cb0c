/*
 * Runs the unload half of a carrier cycle on its own worker thread. start_unload starts it, and
 * messages in msg_queue, signalled through trigEvent, drive it. It waits in LOAD_UNLOCK_REQ for
 * REQ_UNLOAD, then runs two steps without further messages. The first reports FOUP close, carrier
 * completion and ready-to-unload; the second reports transfer blocked, material removal and loss
 * of association, then resets the port display. It then shows the cycle time and count, and either
 * posts REQ_LOAD or, when an end is reserved, notifies the main form and stops.
 */
using System;
using System.Threading;
using System.Windows.Forms;
using DshEngClass;

namespace PrinoRix
{
    public class WpUnload
    {
        formMain
            fm;
        /// <summary>
        /// Main form handle, taken in the constructor and used for the WM_WP_UNLOAD and WM_WP_END
        /// notices.
        /// </summary>
        public IntPtr
            h_main;
        public bool
            activated;
        public AutoResetEvent
            trigEvent;
        DshSV
            sv_class;
        DshCar
            car_class;
        /// <summary>
        /// Monitor form handle, read in start_unload. It is static, so every instance shares it.
        /// </summary>
        public static IntPtr
            h_monitor;
        /// <summary>
        /// Port sent with the monitor texts and the lamp message. It defaults to 1 and is replaced
        /// from DshWpInfo when REQ_UNLOAD is handled.
        /// </summary>
        int
            port;
        string
            carid;

        DshWpInfo
            wp_info;

        Thread
            thread;
        /// <summary>
        /// state is the current DSH_STATE step of unload_thread and is mirrored into DshWpInfo by
        /// set_state.
        /// </summary>
        public int
            state,
            sub_state;
        public bool
            trig_flag;
        public int
            abort_flag,
            stop_flag;
        public DshList
            msg_queue;
        public DshWpInfo.DSH_WP_MSG
            qmsg;
        /// <summary>
        /// Set to NOT_ASSOCIATED and written to SV_LoadPortAssociationStatus before
        /// CE_LoadNotAssociated is sent.
        /// </summary>
        int
            load_port_association_status;

        /// <summary>
        /// Set to 1 while unload_thread runs and back to 0 whenever it returns.
        /// </summary>
        public static int
            active_flag;

        /// <summary>
        /// Needs formMain.fm to exist, because it reads that form's Handle. It registers this
        /// object as DshWpInfo.wp_unload, and the state stays SOPE_IDLE until start_unload.
        /// </summary>
        public WpUnload()
        {
            set_state(DshWpInfo.SOPE_IDLE);
            fm = formMain.fm;
            h_main = fm.Handle;
            trigEvent = new AutoResetEvent(false);
            msg_queue = new DshList(16);
            wp_info = new DshWpInfo();
            qmsg = new DshWpInfo.DSH_WP_MSG();
            DshWpInfo.wp_unload = this;
            port = 1;
        }
        /// <summary>
        /// The value set here holds only until REQ_UNLOAD is handled, when DshWpInfo.get_port
        /// replaces it.
        /// </summary>
        public void
            set_port(int ptn)
        {
            port = ptn;
        }
        /// <summary>
        /// Replaced by DshWpInfo.get_carid when REQ_UNLOAD is handled.
        /// </summary>
        public void
            set_carid(string carid)
        {
            this.carid = carid;
        }
        void
            set_state(int st)
        {
            state = st;
            DshWpInfo.set_unload_state(st);
        }
        /// <summary>
        /// Reads the monitor handle before the thread starts and publishes LOAD_UNLOCK_REQ, so the
        /// first message acted on is REQ_UNLOAD.
        /// </summary>
        public void
            start_unload()
        {
            h_monitor = DshWpInfo.get_monitor_handle();
            set_state((int)DshWpInfo.DSH_STATE.LOAD_UNLOCK_REQ);
            thread = new Thread(unload_thread);
            thread.Start();
        }
        /// <summary>
        /// Signalling trigEvent wakes a thread blocked in WaitOne, so it sees abort_flag and leaves
        /// the loop.
        /// </summary>
        public void
            stop_unload()
        {
            abort_flag = 1;

            if (trigEvent != null)
            {
                trigEvent.Set();
            }
        }
        /// <summary>
        /// Logs the text and ends the thread after the caller's break. The state stays at the step
        /// whose send failed.
        /// </summary>
        void
            error_abort(string err_str)
        {
            OutLog(err_str);
            abort_flag = 1;
            trigEvent.Set();
        }
        /// <summary>
        /// Each pass either waits for a message or, after a step that set wait_flag, sleeps 100 ms
        /// and runs the next state at once. Example: REQ_UNLOAD moves the thread to
        /// LOAD_UNLOCK_COMPLETED. LOAD_UNLOCK_COMPLETED and then CARRIER_COMPLETED run 100 ms
        /// apart, and the thread ends up back in LOAD_UNLOCK_REQ waiting for a message.
        /// </summary>
        void
            unload_thread()
        {
            int
                ei = 0,
                wait_flag = 0;

            active_flag = 1;
            state = (int)DshWpInfo.DSH_STATE.LOAD_UNLOCK_REQ;
            sub_state = 0;

            sv_class = new DshSV();
            car_class = new DshCar();

            while (abort_flag == 0)
            {
                if (wait_flag == 0)
                {
                    if (msg_queue.get_count() == 0) trigEvent.WaitOne();
                    if (abort_flag != 0)
                        break;
                    ei = wp_func.wait_msg(ref abort_flag, ref msg_queue, ref qmsg);
                    // REQ_STOP ends the thread in any state, the same way stop_unload does.
                    if (qmsg.code == DshWpInfo.REQ_STOP)
                        abort_flag = 1;
                    if (abort_flag != 0)
                        break;
                }
                else
                    Thread.Sleep(100);

                // Cleared so the next pass waits for a message again, unless the step below sets
                // it.
                wait_flag = 0;

                switch (state)
                {
                    case (int)DshWpInfo.DSH_STATE.LOAD_UNLOCK_REQ:
                        // REQ_UNLOAD is the code WpProc posts after its control job is deleted; other
                        // codes are ignored here.
                        if (qmsg.code == DshWpInfo.REQ_UNLOAD)
                        {
                            // WM_WP_UNLOAD with 1 here is paired with the 0 sent once the carrier
                            // has left.
                            WinAPI.SendMessage(h_main, formMain.WM_WP_UNLOAD, 1, 0);
                            carid = DshWpInfo.get_carid();
                            port = DshWpInfo.get_port();
                            // The carrier id goes into the dock text. CARRIER_COMPLETED later
                            // moves it to the PT text, and the end of that step clears all three
                            // texts.
                            send_monitor_pt_dock("", carid, "");
                            set_state((int)DshWpInfo.DSH_STATE.LOAD_UNLOCK_COMPLETED);
                            disp_state(" FOUPｸﾛｰｽﾞ完了, 搬出待ち");
                            wait_flag = 1;
                        }
                        break;
                    case (int)DshWpInfo.DSH_STATE.LOAD_UNLOCK_COMPLETED:
                        send_monitor_msg(3027, 0);
                        // Reports go out as CloseFoup, CarComplete and then ReadyToUnload. A
                        // failed send ends the thread with the state left at
                        // LOAD_UNLOCK_COMPLETED, and SV_TransferStatus is set to 3 only after all
                        // three succeed.
                        ei = send_s6f11_wait(eng_id.CE_CloseFoup);
                        if (ei != 0)
                        {
                            error_abort("S6F11 send error CEID = CE_CloseFoup");
                            break;
                        }
                        ei = send_s6f11_wait(eng_id.CE_CarComplete);
                        if (ei != 0)
                        {
                            error_abort("S6F11 send error CEID = CE_CarComplete");
                            break;
                        }
                        ei = send_s6f11_wait(eng_id.CE_ReadyToUnload);
                        if (ei != 0)
                        {
                            error_abort("S6F11 send error CEID = CE_ReadyToUnload");
                            break;
                        }
                        int transfer_status = 3;
                        sv_class.set_id(eng_id.SV_TransferStatus);
                        sv_class.set_value(transfer_status);
                        set_state((int)DshWpInfo.DSH_STATE.CARRIER_COMPLETED);
                        disp_state(" 搬出開始");
                        wait_flag = 1;
                        break;
                    case (int)DshWpInfo.DSH_STATE.CARRIER_COMPLETED:
                        send_monitor_msg(3028, 0);
                        send_monitor_pt_dock(carid, "", "");
                        int load_transfer_status = 1;
                        // Each status variable is written just before its report: the transfer
                        // status before CE_LoadTransferBlocked, and the association status before
                        // CE_LoadNotAssociated.
                        sv_class.set_id(eng_id.SV_LoadPortTransferStatus);
                        sv_class.set_value(load_transfer_status);
                        ei = send_s6f11_wait(eng_id.CE_LoadTransferBlocked);
                        if (ei != 0)
                        {
                            error_abort("S6F11 send error CEID = CE_LoadTransferBlocked");
                            break;
                        }
                        ei = send_s6f11_wait(eng_id.CE_MaterialRemoved);
                        if (ei != 0)
                        {
                            error_abort("S6F11 send error CEID = CE_MaterialRemoved");
                            break;
                        }
                        load_port_association_status = ASSOCIATION_STATE.NOT_ASSOCIATED;
                        sv_class.set_id(eng_id.SV_LoadPortAssociationStatus);
                        sv_class.set_value(load_port_association_status);
                        ei = send_s6f11_wait(eng_id.CE_LoadNotAssociated);
                        if (ei != 0)
                        {
                            error_abort("S6F11 send error CEID = CE_LoadNotAssociated");
                            break;
                        }
                        // Lamp value 0 and three empty texts reset this port's display before the
                        // cycle time is shown.
                        WinAPI.SendMessage(h_monitor, formMonitor.WM_PORT_LAMP, 0, port);
                        send_monitor_pt_dock("", "", "");
                        disp_cycle_time();
                        disp_state(" 搬出完了, Ready to load");
                        // The state returns to LOAD_UNLOCK_REQ before the branch below, so a
                        // thread that keeps running waits for the next REQ_UNLOAD.
                        set_state((int)DshWpInfo.DSH_STATE.LOAD_UNLOCK_REQ);
                        WinAPI.SendMessage(h_main, formMain.WM_WP_UNLOAD, 0, 0);
                        // With no end reservation, it posts REQ_LOAD and waits for the next carrier.
                        // With one, it sends WM_WP_END to the main form and ends this thread once the
                        // switch is left, with no log line.
                        if (DshWpInfo.get_end_reservation() == 0)
                            DshWpInfo.send_wp_msg(
                                DshWpInfo.ATTR_LOAD,
                                DshWpInfo.REQ_LOAD,
                                0,
                                0,
                                IntPtr.Zero,
                                IntPtr.Zero
                            );
                        else
                        {
                            WinAPI.SendMessage(h_main, formMain.WM_WP_END, 0, 0);
                            abort_flag = 1;
                        }
                        break;
                }
            }
            active_flag = 0;
        }
        /// <summary>
        /// Returns the sender's result unchanged, with 0 meaning success. The DshCE object only
        /// supplies the event name for the log line and is disposed afterwards.
        /// </summary>
        int
            send_s6f11_wait(uint ceid)
        {
            int
                ei;
            DshS6F11Send
                s6f11_class = new DshS6F11Send();
            DshCE
                ce;

            ei = s6f11_class.send_wait(ceid);
            ce = new DshCE(ceid);
            if (ei == 0)
                OutLog("  s6f11 ceid=" + ceid.ToString() + "  " + ce.name);
            else
                OutLog("  s6f11 send error ei=" + ei.ToString() + " ceid=" + ceid.ToString() + "  " + ce.name);
            ce.Dispose();

            return ei;
        }
        void
            send_monitor_msg(int wm, int wPar)
        {
            WinAPI.SendMessage(h_monitor, wm, wPar, 0);
        }
        /// <summary>
        /// Sets the monitor's PT, dock and work texts for this port in that order. Each ANSI buffer
        /// is freed as soon as its SendMessage returns.
        /// </summary>
        void
            send_monitor_pt_dock(string pt_txt, string dock_txt, string work_txt)
        {
            IntPtr
                c_str;

            c_str = System.Runtime.InteropServices.Marshal.StringToCoTaskMemAnsi(pt_txt);
            WinAPI.SendMessage(h_monitor, formMonitor.WM_PT_TEXT, c_str, port);
            System.Runtime.InteropServices.Marshal.FreeCoTaskMem(c_str);

            c_str = System.Runtime.InteropServices.Marshal.StringToCoTaskMemAnsi(dock_txt);
            WinAPI.SendMessage(h_monitor, formMonitor.WM_DOCK_TEXT, c_str, port);
            System.Runtime.InteropServices.Marshal.FreeCoTaskMem(c_str);

            c_str = System.Runtime.InteropServices.Marshal.StringToCoTaskMemAnsi(work_txt);
            WinAPI.SendMessage(h_monitor, formMonitor.WM_WORK_TEXT, c_str, port);
            System.Runtime.InteropServices.Marshal.FreeCoTaskMem(c_str);
        }
        /// <summary>
        /// Does nothing while the monitor state is SOPE_INACTIVE. The other monitor sends in this
        /// class do not make this check.
        /// </summary>
        void
            disp_state(string str)
        {
            IntPtr
                c_str;

            if (DshWpInfo.get_monitor_state() == DshWpInfo.SOPE_INACTIVE)
                return;
            c_str = System.Runtime.InteropServices.Marshal.StringToCoTaskMemAnsi(str);
            WinAPI.SendMessage(h_monitor, formMonitor.WM_STATE, c_str, 0);
            System.Runtime.InteropServices.Marshal.FreeCoTaskMem(c_str);
        }
        /// <summary>
        /// Shows the float from DshLib.StopPerformanceTimer(0), as its ToString text followed by "
        /// sec". The count is bumped before it is read, so the value sent with WM_COUNT already
        /// includes this carrier's bump.
        /// </summary>
        void
            disp_cycle_time()
        {
            float
                load_exec_time;

            load_exec_time = DshLib.StopPerformanceTimer(0);
            string str = load_exec_time.ToString() + " sec";

            IntPtr
                c_str;

            c_str = System.Runtime.InteropServices.Marshal.StringToCoTaskMemAnsi(str);
            WinAPI.SendMessage(h_monitor, formMonitor.WM_CYCLE_TIME, c_str, 0);
            System.Runtime.InteropServices.Marshal.FreeCoTaskMem(c_str);

            DshWpInfo.bump_wp_count();
            WinAPI.SendMessage(h_monitor, formMonitor.WM_COUNT, DshWpInfo.get_wp_count(), 0);
        }
        /// <summary>
        /// Appends a newline and writes through formMain.fm, so the main form must still exist
        /// whenever the worker logs.
        /// </summary>
        void
            OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }
    }
}
