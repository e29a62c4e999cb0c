/*
 * Runs one carrier's processing cycle on its own worker thread as a state machine: recipe set,
 * process job created, control job selected, execution, completion and control job deletion.
 * Messages reach the thread through msg_queue and trigEvent. The current state decides whether the
 * code of the message taken into qmsg starts its next step. Each step writes status variables
 * through DshSV and sends S6F11 event reports, and the first failed send ends the thread. The
 * state is mirrored into DshWpInfo, and the monitor and main windows follow it through window
 * messages. After the control job is deleted, the thread hands the carrier to the unload worker
 * and goes back to DOSE_MAP_WAIT.
 */
using System;
using System.Threading;
using System.Windows.Forms;
using DshEngClass;

namespace PrinoRix
{
    public class WpProc
    {
        formMain
            fm;
        public AutoResetEvent
            trigEvent;
        DshSV
            sv_class;
        DshCar
            car_class;
        /// <summary>
        /// Monitor form handle, read in start_proc. It is static, so every instance shares it, and
        /// every monitor update in this class goes to it.
        /// </summary>
        public static IntPtr
            h_monitor;
        /// <summary>
        /// Port number sent with the monitor text and lamp messages. It starts at 1 and is replaced
        /// from DshWpInfo when EV_RCP_SET is handled.
        /// </summary>
        public int
            port = 1;

        /// <summary>
        /// Ids of the current carrier, recipe, process job and control job, plus the process job
        /// state text. Each is filled in by the step that handles it and kept until the next cycle
        /// overwrites it.
        /// </summary>
        string
            carid,
            rcpid,
            prjid,
            prj_state,
            cjid;
        /// <summary>
        /// cj_state holds a DSH_CJOB_STATE value. Both fields are written to status variables
        /// before their reports.
        /// </summary>
        int
            cj_state,
            load_car_access_status;

        /// <summary>
        /// Main form handle, taken in the constructor and used for the WM_WP_PROC notices.
        /// </summary>
        static IntPtr
            h_main;
    
        DshWpInfo
            wp_info;

        Thread
            thread;
        /// <summary>
        /// state is the current DSH_STATE step of proc_thread. A nonzero abort_flag ends the loop,
        /// and it is checked both before and after each message wait.
        /// </summary>
        public int
            state,
            abort_flag;
        public DshList
            msg_queue;
        /// <summary>
        /// Last message taken from msg_queue. Steps run with wait_flag set still see this same
        /// message.
        /// </summary>
        public DshWpInfo.DSH_WP_MSG
            qmsg;

        /// <summary>
        /// Set to 1 while proc_thread runs and back to 0 when it returns, whether it stopped
        /// normally or after a send error.
        /// </summary>
        public static int
            active_flag;

        public static bool
            activated = false;

        /// <summary>
        /// Must run after formMain.fm exists, because it reads that form's Handle. It registers
        /// this object as DshWpInfo.wp_proc, and the state stays SOPE_IDLE until start_proc.
        /// </summary>
        public WpProc()
        {
            set_state(DshWpInfo.SOPE_IDLE);
            fm = formMain.fm;
            h_main = fm.Handle;
            trigEvent = new AutoResetEvent(false);
            msg_queue = new DshList(16);
            wp_info = new DshWpInfo();
            qmsg = new DshWpInfo.DSH_WP_MSG();
            DshWpInfo.wp_proc = this;
        }
        /// <summary>
        /// Updates the local state and the copy in DshWpInfo together, so other code reading
        /// DshWpInfo sees each step.
        /// </summary>
        void
            set_state(int st)
        {
            state = st;
            DshWpInfo.set_proc_state(st);
        }
        /// <summary>
        /// Reads the monitor handle before the thread starts, because every step sends to it. It
        /// publishes DOSE_MAP_WAIT, so the first message acted on is EV_RCP_SET.
        /// </summary>
        public void
            start_proc()
        {
            h_monitor = DshWpInfo.get_monitor_handle();
            set_state((int)DshWpInfo.DSH_STATE.DOSE_MAP_WAIT);
            thread = new Thread(proc_thread);
            thread.Start();
        }
        /// <summary>
        /// Setting the flag alone would not wake a thread blocked in WaitOne. Signalling trigEvent
        /// lets it return, see abort_flag and leave the loop.
        /// </summary>
        public void
            stop_proc()
        {
            abort_flag = 1;

            if (trigEvent != null)
            {
                trigEvent.Set();
            }
        }
        public void
            set_carid(string cid)
        {
            carid = cid;
        }
        /// <summary>
        /// Unlike stop_proc, this does not signal trigEvent, so a thread blocked in WaitOne keeps
        /// waiting until the next signal.
        /// </summary>
        public void
            set_abort_flag()
        {
            abort_flag = 1;
        }
        /// <summary>
        /// Logs the text and ends the thread. The caller's break leaves the switch, and the while
        /// test then finds abort_flag set, so the state stays at the failed step.
        /// </summary>
        void
            error_abort(string err_str)
        {
            OutLog(err_str);
            abort_flag = 1;
            trigEvent.Set();
        }
        /// <summary>
        /// Each pass either waits for a message or, if the previous step set wait_flag, sleeps 100
        /// ms and runs the new state at once with the old qmsg. Example: EV_CJ_WAIT moves
        /// PRJOB_CREATED to CJOB_SELECTED with wait_flag set. CJOB_SELECTED, EXEC_COMPLETED and
        /// PRJOB_COMPLETED then follow each other with no messages. PRJOB_DELETED leaves wait_flag
        /// clear, so CJOB_COMPLETED waits for EV_CJ_DEL.
        /// </summary>
        void
            proc_thread()
        {
            int
                ei = 0,
                wait_flag = 0;

            active_flag = 1;
            // Assigned directly here; start_proc has already published the same value through
            // set_state.
            state = (int)DshWpInfo.DSH_STATE.DOSE_MAP_WAIT;

            // Created on the worker thread and reused by every step of every cycle.
            sv_class = new DshSV();
            car_class = new DshCar();

            while (abort_flag == 0)
            {
                if (wait_flag == 0)
                {
                    // WaitOne is skipped while messages are queued, so a backlog is handled
                    // without blocking. The abort check right after it catches a wake-up from
                    // stop_proc.
                    if (msg_queue.get_count() == 0) trigEvent.WaitOne();
                    if (abort_flag != 0)
                        break;
                    ei = wp_func.wait_msg(ref abort_flag, ref msg_queue, ref qmsg);
                    if (abort_flag != 0)
                        break;
                }
                else
                    Thread.Sleep(100);

                // Cleared so the next pass waits for a message again, unless the step below sets
                // it.
                wait_flag = 0;
                DshCj
                    cj_class;

                // A message whose code the current state does not test for is ignored, and the
                // state stays the same.
                switch (state)
                {
                    case (int)DshWpInfo.DSH_STATE.DOSE_MAP_WAIT:
                        if (qmsg.code == DshWpInfo.EV_RCP_SET)
                        {
                            // WM_WP_PROC with 1 here is paired with the 0 sent after the control
                            // job is deleted.
                            WinAPI.SendMessage(h_main, formMain.WM_WP_PROC, 1, 0);
                            port = DshWpInfo.get_port();
                            carid = DshWpInfo.get_carid();
                            // The carrier id goes into the work text; the PT and dock texts are
                            // sent empty.
                            send_monitor_pt_dock("", "", carid);
                            rcpid = DshWpInfo.get_rcpid();
                            // sv_class is reused for every status variable: set_id picks the
                            // variable and the following set_value writes it, so the two calls
                            // must stay in pairs.
                            sv_class.set_id(eng_id.SV_PPID);
                            sv_class.set_value(rcpid);
                            send_monitor_msg(formMonitor.WM_RCPID, rcpid);
                            set_state((int)DshWpInfo.DSH_STATE.DOSE_MAP_READY);
                            disp_state(" Process Program Ready, ﾎｽﾄ Process Job待ち");
                        }
                        break;
                    case (int)DshWpInfo.DSH_STATE.DOSE_MAP_READY:
                        if (qmsg.code == DshWpInfo.EV_PRJ_REQ)
                        { 
                            prjid = DshWpInfo.get_prjid();
                            sv_class.set_id(eng_id.SV_PrjID);
                            sv_class.set_value(prjid);
                            send_monitor_msg(formMonitor.WM_PRJID, prjid);
                            // The job id and the PRJOBPOOLED text are stored before the report, so
                            // both are already set when CE_PrJobPooled is sent.
                            prj_state = "PRJOBPOOLED";
                            sv_class.set_id(eng_id.SV_PrjState);
                            sv_class.set_value(prj_state);
                            ei = send_s6f11_wait(eng_id.CE_PrJobPooled);
                            if (ei != 0)
                            {
                                error_abort("S6F11 send error CEID = CE_PrJobPooled");
                                break;
                            }
                            set_state((int)DshWpInfo.DSH_STATE.PRJOB_CREATED);
                            disp_state(" Process Job Ready, ﾎｽﾄ Control Job待ち");
                        }
                        break;
                    case (int)DshWpInfo.DSH_STATE.PRJOB_CREATED:
                        if (qmsg.code == DshWpInfo.EV_CJ_WAIT)
                        {
                            cjid = DshWpInfo.get_cjid();
                            // The control job is recorded as CJOB_QUEUED through a DshCj that is
                            // disposed right away. The status variable then gets the same value.
                            cj_class = new DshCj(cjid);
                            cj_state = (int)DshWpInfo.DSH_CJOB_STATE.CJOB_QUEUED;
                            cj_class.state = cj_state;
                            cj_class.set();
                            cj_class.Dispose();
                        
                            sv_class.set_id(eng_id.SV_CJID);
                            sv_class.set_value(cjid);
                            send_monitor_msg(formMonitor.WM_CJID, cjid);
                            sv_class.set_id(eng_id.SV_CjState);
                            sv_class.set_value(cj_state);
                            ei = send_s6f11_wait(eng_id.CE_CJobSelected);
                            if (ei != 0)
                            {
                                error_abort("S6F11 send error CEID = CE_CJobSelected");
                                break;
                            }
                            set_state((int)DshWpInfo.DSH_STATE.CJOB_SELECTED);
                            disp_state(" Control Job Ready, 処理開始待ち");
                            // Makes the next pass run CJOB_SELECTED after 100 ms without waiting
                            // for a message.
                            wait_flag = 1;
                        }
                        break;
                    case (int)DshWpInfo.DSH_STATE.CJOB_SELECTED:
                        send_monitor_msg(3025, 0);
                        cj_state = (int)DshWpInfo.DSH_CJOB_STATE.CJOB_EXECUTING;
                        sv_class.set_id(eng_id.SV_CjState);
                        sv_class.set_value(cj_state);
                        disp_state(" 処理中, 処理終了待ち");
                        // Five reports follow in a fixed order: ExecBegan, PrJobSetup,
                        // CarInAccess, SubstInProcess and PrJobProcessing. The job state text
                        // changes to SETTINGUP and then PROCESSING between them. A failed send
                        // ends the thread with the state left at CJOB_SELECTED.
                        ei = send_s6f11_wait(eng_id.CE_ExecBegan);
                        if (ei != 0)
                        {
                            error_abort("S6F11 send error CEID = CE_ExecBegan");
                            break;
                        }
                        prj_state = "SETTINGUP";
                        sv_class.set_id(eng_id.SV_PrjState);
                        sv_class.set_value(prj_state);
                        ei = send_s6f11_wait(eng_id.CE_PrJobSetup);
                        if (ei != 0)
                        {
                            error_abort("S6F11 send error CEID = CE_PrJobSetup");
                            break;
                        }
                        ei = send_s6f11_wait(eng_id.CE_CarInAccess);
                        if (ei != 0)
                        {
                            error_abort("S6F11 send error CEID = CE_CarInAccess");
                            break;
                        }
                        ei = send_s6f11_wait(eng_id.CE_SubstInProcess);
                        if (ei != 0)
                        {
                            error_abort("S6F11 send error CEID = CE_SubstInProcess");
                            break;
                        }
                        prj_state = "PROCESSING";
                        sv_class.set_id(eng_id.SV_PrjState);
                        sv_class.set_value(prj_state);
                        ei = send_s6f11_wait(eng_id.CE_PrJobProcessing);
                        if (ei != 0)
                        {
                            error_abort("S6F11 send error CEID = CE_PrJobProcessing");
                            break;
                        }
                        // Keeps the job in PROCESSING for 3 seconds before moving to
                        // EXEC_COMPLETED.
                        Thread.Sleep(3000);
                        set_state((int)DshWpInfo.DSH_STATE.EXEC_COMPLETED);
                        disp_state(" 処理終了");
                        wait_flag = 1;
                        break;
                    case (int)DshWpInfo.DSH_STATE.EXEC_COMPLETED:
                        send_monitor_msg(3026, 0);
                        WinAPI.SendMessage(h_monitor, formMonitor.WM_PORT_LAMP, 2, port);
                        load_car_access_status = 2;
                        sv_class.set_id(8221u);
                        sv_class.set_value(load_car_access_status);
                        // Three completion reports follow in order. The job state text becomes
                        // PROCCOMPLETE before the second and PRJOBCOMPLETE before the third, and
                        // any send error leaves the state at EXEC_COMPLETED.
                        ei = send_s6f11_wait(eng_id.CE_SubstProcessingComplete);
                        if (ei != 0)
                        {
                            error_abort("S6F11 send error CEID = CE_SubstProcessingComplete");
                            break;
                        }
                        prj_state = "PROCCOMPLETE";
                        sv_class.set_id(eng_id.SV_PrjState);
                        sv_class.set_value(prj_state);
                        ei = send_s6f11_wait(eng_id.CE_ProcessingComplete);
                        if (ei != 0)
                        {
                            error_abort("S6F11 send error CEID = CE_ProcessingComplete");
                            break;
                        }
                        prj_state = "PRJOBCOMPLETE";
                        sv_class.set_id(eng_id.SV_PrjState);
                        sv_class.set_value(prj_state);
                        ei = send_s6f11_wait(eng_id.CE_PrJobComplete);
                        if (ei != 0)
                        {
                            error_abort("S6F11 send error CEID = CE_PrJobComplete");
                            break;
                        }
                        set_state((int)DshWpInfo.DSH_STATE.PRJOB_COMPLETED);
                        disp_state(" PRJ COMPLETE");
                        wait_flag = 1;
                        break;
                    case (int)DshWpInfo.DSH_STATE.PRJOB_COMPLETED:
                        // The process job is deleted before the control job is marked complete,
                        // and this step sends no report.
                        DshPrj prj_class = new DshPrj();
                        prj_class.delete(prjid);
                        prj_class.Dispose();
                        set_state((int)DshWpInfo.DSH_STATE.PRJOB_DELETED);
                        wait_flag = 1;
                        break;
                    case (int)DshWpInfo.DSH_STATE.PRJOB_DELETED:
                        // The completed state is written both to the status variable and to a new
                        // DshCj whose id is set after construction. CE_CJobComplete is reported
                        // after that.
                        cj_state = (int)DshWpInfo.DSH_CJOB_STATE.CJOB_COMPLETED;
                        sv_class.set_id(eng_id.SV_CjState);
                        sv_class.set_value(cj_state);
                        cj_class = new DshCj();
                        cj_class.id = cjid;
                        cj_class.state = cj_state;
                        cj_class.set();
                        cj_class.Dispose();
                        Thread.Sleep(10);
                        ei = send_s6f11_wait(eng_id.CE_CJobComplete);
                        if (ei != 0)
                        {
                            error_abort("S6F11 send error CEID = CE_CJobComplete");
                            break;
                        }
                        set_state((int)DshWpInfo.DSH_STATE.CJOB_COMPLETED);
                        disp_state(" CJ COMPLETE, ﾎｽﾄ CJ削除要求待ち");
                        Thread.Sleep(10);
                        break;
                    case (int)DshWpInfo.DSH_STATE.CJOB_COMPLETED:
                        // Only EV_CJ_DEL ends the cycle. It deletes the control job, resets its
                        // state variable to CJOB_QUEUED and reports CE_CJobDeleted before the
                        // unload hand-off.
                        if (qmsg.code == DshWpInfo.EV_CJ_DEL)
                        {
                            cj_class = new DshCj();
                            cj_class.delete(cjid);
                            cj_class.Dispose();
                            cj_state = (int)DshWpInfo.DSH_CJOB_STATE.CJOB_QUEUED;
                            sv_class.set_id(eng_id.SV_CjState);
                            sv_class.set_value(cj_state);
                            ei = send_s6f11_wait(eng_id.CE_CJobDeleted);
                            if (ei != 0)
                            {
                                error_abort("S6F11 send error CEID = CE_CJobDeleted");
                                break;
                            }
                         
                            WinAPI.SendMessage(h_main, formMain.WM_WP_PROC, 0, 0);
                            // Posts REQ_UNLOAD, the code WpUnload waits for in LOAD_UNLOCK_REQ;
                            // this hands the carrier to the unload worker.
                            DshWpInfo.send_wp_msg(
                                DshWpInfo.ATTR_UNLOAD,
                                DshWpInfo.REQ_UNLOAD,
                                0,
                                0,
                                IntPtr.Zero,
                                IntPtr.Zero
                            );
                            disp_state(" CJ 削除完了, FOUP閉待ち");
                            // Going back to DOSE_MAP_WAIT lets the same thread take the next
                            // EV_RCP_SET without a restart.
                            set_state((int)DshWpInfo.DSH_STATE.DOSE_MAP_WAIT);
                        }
                        break;
                }
            }
            // Runs on every exit from the loop, so active_flag is 0 after a stop, a send error or
            // an end of cycle.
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
        /// <summary>
        /// Sends an integer wParam to the monitor window with lParam 0.
        /// </summary>
        void
            send_monitor_msg(int wm, int wPar)
        {
            WinAPI.SendMessage(h_monitor, wm, wPar, 0);
        }
        /// <summary>
        /// Passes the text as an ANSI copy in COM task memory. The copy is freed as soon as
        /// SendMessage returns, so the monitor can read the pointer only during the call.
        /// </summary>
        void
            send_monitor_msg(int wm, string wPar)
        {
            IntPtr
                c_str;

            c_str = System.Runtime.InteropServices.Marshal.StringToCoTaskMemAnsi(wPar);
            WinAPI.SendMessage(h_monitor, wm, c_str, 0);
            System.Runtime.InteropServices.Marshal.FreeCoTaskMem(c_str);
        }
        /// <summary>
        /// Sets the monitor's PT, dock and work texts for this port in that order. Each text gets
        /// its own temporary ANSI buffer, freed right after its send.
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
