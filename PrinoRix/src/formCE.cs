/*
 * Queries and sends collection events (CEIDs) through DshCE: it lists their IDs and names, reads
 * or sets their enabled state, shows linked report IDs and content, and sends S6F11 event reports
 * singly or continuously. setup_list fills id_list and name_list, and both cbId (query buttons,
 * through get_id) and cbCeid (the sender) index into those same arrays. A send either runs
 * send_wait on a worker thread or completes through the static callback_NotifyEvent. On success
 * each raises s6f11_count, sets s6f11_end_flag and sends WM_CE_END and, while looping, WM_CE_NEXT
 * to this window. timer1 drives continuous sending off these shared static flags.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using System.Windows.Forms;
using System.Security.Permissions;
using ValreTec;

using DshEngClass;

namespace PrinoRix
{
    public partial class formCE : Form
    {
        /// <summary>
        /// Capacity of id_list and name_list and the limit passed to get_id_list, so at most 512
        /// CEIDs are listed.
        /// </summary>
        const int MAX_ID = 512;

        private formMain fm;
        /// <summary>
        /// Number of valid entries in id_list and name_list as of the last setup_list; cbId and
        /// cbCeid hold exactly these names in the same order, so a combo index is an array index.
        /// </summary>
        private int id_count;
        /// <summary>
        /// Shared by every query button; get_id re-points it at the selected CEID before each use,
        /// so its state is only as current as the last get_id or set_ceid call.
        /// </summary>
        private DshCE obj_info;

        public static formCE f_CE;
        public static IntPtr h_CE;

        /// <summary>
        /// Window handle that the static callback and the send thread target with WM_CE_END and
        /// WM_CE_NEXT; set in formCE_Load.
        /// </summary>
        private static IntPtr h_ce;
        /// <summary>
        /// Created once and kept in a static field; the same delegate goes to every non-blocking
        /// send.
        /// </summary>
        private static DshCallback.callback_s6f11 cback_s6f11
                        = new DshCallback.callback_s6f11(callback_NotifyEvent);

        /// <summary>
        /// 1 shows each sent event's content after a send, 0 only its id and name; it mirrors
        /// cbCeDisp's index.
        /// </summary>
        public static int disp_ce_mode = 1;

        public uint next_ceid;
        public string next_ce_name;
        /// <summary>
        /// 1 while continuous sending is on. Setting it to 0 makes every later timer tick do
        /// nothing, which is how both the stop button and closing end a run.
        /// </summary>
        private static int s6f11_loop_flag = 0;
        /// <summary>
        /// In wait mode 0 the timer sends only when this is 1, and a send sets it back to 1 only
        /// once it completes, so each send waits for the previous one.
        /// </summary>
        private static int s6f11_end_flag = 0;
        /// <summary>
        /// Completed sends since the last start, copied into txtCount on WM_CE_END.
        /// </summary>
        private static int s6f11_count = 0;
        private uint[] id_list = new uint[MAX_ID];
        private string[] name_list = new string[MAX_ID];
        /// <summary>
        /// Ticks counted in wait modes 1 to 8 against their stop count; reset when the limit is
        /// passed.
        /// </summary>
        private int c_count = 0;

        private formDgv f_dgv;
        private int timer_interval_ms = 10;

        public formCE()
        {
            InitializeComponent();
        }

        private void formCE_Load(object sender, System.EventArgs e)
        {
            // Owner must be the formMain that opened this form; fm is used at once to place the
            // window and again on closing.
            fm = (formMain)(this.Owner);
            h_ce = this.Handle;
            f_CE = this;
            h_CE = this.Handle;
            this.Top = 0;
            this.Left = fm.Left + fm.Width;
            cbOnOff.SelectedIndex = 1;
            cbOrder.SelectedIndex = 0;
            // obj_info must exist before setup_list, which reads the CEID list through it.
            obj_info = new DshCE(0);
            setup_list();
            cbTarget.SelectedIndex = 0;
            // Setting index 1 fires cbCeDisp_SelectedIndexChanged, so disp_ce_mode starts at
            // detailed display.
            cbCeDisp.SelectedIndex = 1;
            cbBlock.SelectedIndex = 0;
            cbWaitMode.SelectedIndex = 0;
        }

        private void formCE_FormClosing(object sender,
                                        System.Windows.Forms.FormClosingEventArgs e)
        {
            // Order: flag the list window, stop the loop, release obj_info, then re-enable the
            // main form's btnCE.
            post_closing();
            // A continuous send ends with the window.
            s6f11_loop_flag = 0;
            obj_info.Dispose();
            fm.btnCE.Enabled = true;
            class_form_info.reset_form_info(class_form_info.FX_CE);
        }

        private void btnQuit_Click(object sender, System.EventArgs e)
        {
            this.Close();
        }

        /// <summary>
        /// Static so the callback and the send thread can log; each line gets a trailing newline
        /// before going to formMain.fm.OutLog.
        /// </summary>
        public static void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }

        private void setup_list()
        {
            // get_id_list fills both arrays up to MAX_ID entries and returns the count. With a
            // count of 0 both combos stay empty with no selection, and btnNEvent then logs an
            // invalid ceid.
            id_count = obj_info.get_id_list(id_list, name_list, MAX_ID);
            cbId.Items.Clear();
            cbCeid.Items.Clear();
            if (id_count > 0)
            {
                for (int i = 0; i < id_count; i++)
                {
                    cbId.Items.Add(name_list[i]);
                }
                cbId.SelectedIndex = 0;

                for (int i = 0; i < id_count; i++)
                {
                    cbCeid.Items.Add(name_list[i]);
                }
                cbCeid.SelectedIndex = 0;
            }
        }

        private UInt32 get_id()
        {
            uint id;

            // Reads cbId, not cbCeid. An invalid id is only logged; it is still returned, and
            // obj_info stays set to it. With nothing selected no event has the id.
            id = cbId.SelectedIndex < 0 ? UInt32.MaxValue : id_list[cbId.SelectedIndex];
            obj_info.set_ceid(id);
            if (obj_info.valid == false)
            {
                OutLog("!! ceid invalid");
            }
            else
            {
                OutLog("** ceid = " + id.ToString() + " "
                        + name_list[cbId.SelectedIndex]);
            }
            return (id);
        }

        private void btnGetList_Click(object sender, System.EventArgs e)
        {
            OutLog("----- CEID List -----");
            // Logs the current cbId selection first.
            get_id();

            // This local count hides the field: the arrays are refilled, but id_count and both
            // combos keep the list from the last setup_list until 更新 is pressed.
            int id_count = obj_info.get_id_list(id_list, name_list, MAX_ID);
            for (int i = 0; i < id_count; i++)
            {
                OutLog("   " + DshLib.LeftPad(i.ToString(), 3) + ". = "
                        + DshLib.LeftPad(id_list[i].ToString(), 5) + " "
                        + name_list[i] + "\n");
            }
        }

        private void btnName_Click(object sender, System.EventArgs e)
        {
            get_id();
            OutLog("    name = " + obj_info.name);
        }

        private void btnSetEnable_Click(object sender, System.EventArgs e)
        {
            OutLog("----- ceed set (on/off) -----");
            get_id();
            // Index 0 is OFF(0), so any other index, including none, means ON.
            bool ena = (cbOnOff.SelectedIndex == 0) ? false : true;
            // "全部" applies the setting to every CEID of the list.
            if (cbTarget.SelectedIndex == 1)
            {
                for (int i = 0; i < id_count; i++)
                {
                    // Each call re-points obj_info, so after the loop it is left on the last CEID
                    // of the list, not the selected one.
                    obj_info.set_ceid(id_list[i]);
                    obj_info.set_enabled(ena);
                }
            }
            else obj_info.set_enabled(ena);
            // The logged state is the requested one, not read back.
            if (ena == true)
            {
                OutLog("    ON");
            }
            else
            {
                OutLog("    OFF");
            }
        }

        private void btnGetEnabled_Click(object sender, System.EventArgs e)
        {
            OutLog("----- ceed get (on/off) -----");
            get_id();

            // Reads the state of the CEID that get_id just selected.
            if (obj_info.enabled == true)
            {
                OutLog("    ON");
            }
            else
            {
                OutLog("    OFF");
            }
        }

        private void btnGetRpid_Click(object sender, System.EventArgs e)
        {
            OutLog("----- Link RPID -----");
            // 0 to 15 from cbOrder, a position in the CEID's linked report list.
            int target = cbOrder.SelectedIndex;

            get_id();

            // For example, with rp_count 3, orders 0 to 2 print and order 3 logs that no rpid
            // exists.
            if (target >= obj_info.rp_count)
            {
                OutLog("  !! order " + target.ToString() + " - rpid not exists");
                return;
            }
            OutLog("  order-" + target.ToString() + " rpid = "
                         + DshLib.LeftPad(obj_info.rpid_list[target].ToString(), 5)
                         + " " + obj_info.rpname_list[target]
                    );
        }

        private void getAllRpid_Click(object sender, System.EventArgs e)
        {
            OutLog("----- All Link RPID -----");
            get_id();

            OutLog("   rpcount = " + obj_info.rp_count.ToString());

            // rpid_list and rpname_list are read in parallel, one line per linked report.
            for (int order = 0; order < obj_info.rp_count; order++)
            {
                OutLog("  " + order.ToString() + ".  rpid="
                    + DshLib.LeftPad(obj_info.rpid_list[order].ToString(), 5)
                    + " " + obj_info.rpname_list[order]
                  );
            }
        }

        private void btnCount_Click(object sender, System.EventArgs e)
        {
            get_id();
            OutLog("  rp_count = " + obj_info.rp_count.ToString());
        }

        private void btnGetContent_Click(object sender, System.EventArgs e)
        {
            int rval;
            // Replaced by get_content's out value; whatever comes back is disposed whatever rval
            // is.
            DshCeContent ceinfo = new DshCeContent();

            get_id();
            rval = obj_info.get_content(out ceinfo);
            OutLog("  get_content() ei=" + rval.ToString());
            if (rval == DshCE.EC_OK)
            {
                disp_ce_info.disp_DshCeContent(ref ceinfo);
            }
            ceinfo.Dispose();
        }

        private void btnRefresh_Click(object sender, System.EventArgs e)
        {
            setup_list();
        }

        private void btnNEvent_Click(object sender, System.EventArgs e)
        {
            uint ceid;
            int rval;

            // Sends use cbCeid, not cbId, so the query buttons and the sender may point at
            // different CEIDs.
            if (cbCeid.SelectedIndex < 0)
            {
                OutLog("!! ceid invalid");
                return;
            }
            ceid = id_list[cbCeid.SelectedIndex];

            // ﾌﾞﾛｯｸﾓｰﾄﾞ runs send_wait on a new thread and returns at once, so the UI keeps
            // handling messages while the send waits; the result reaches the window through
            // WM_CE_END and WM_CE_NEXT.
            if (cbBlock.SelectedIndex == 1)
            {
                Thread thr = new Thread(s6f11_thread);
                thr.Start(ceid);
                return;
            }

            DshS6F11Send s6f11 = new DshS6F11Send(ceid);

            // Non-blocking send: completion is reported later through callback_NotifyEvent, which
            // does the counting and the step to the next CEID; here only the immediate return code
            // is logged.
            rval = s6f11.send(cback_s6f11, DshConst.EVT_CE_S6F11);
            OutLog("  send_s6f11() ceid  = " + ceid.ToString() + "  "
                                + name_list[cbCeid.SelectedIndex]);
            OutLog("    ei = " + rval.ToString());
            s6f11.Dispose();
        }

        private void s6f11_thread(object para)
        {
            // para is the ceid boxed by thr.Start.
            UInt32 ceid = Convert.ToUInt32(para);
            int rval;
            // A separate DshCE used only for the name in the log, so the form's obj_info is not
            // touched from this thread.
            DshCE ce_info = new DshCE(ceid);

            DshS6F11Send s6f11 = new DshS6F11Send(ceid);
            rval = s6f11.send_wait(ceid);
            OutLog("  S6F11 send_wait() ceid =" + ceid.ToString()
                         + "  " + ce_info.name);
            OutLog("    ei = " + rval.ToString());
            // On any other result s6f11_end_flag stays 0, so in wait mode 0 the loop sends nothing
            // more until it is stopped and started again.
            if (rval == DshEngine.EC_OK)
            {
                disp_send_result(ceid);
                // Send threads can end together, so the count is raised atomically.
                Interlocked.Increment(ref s6f11_count);
                // WM_CE_END is sent before WM_CE_NEXT, and the end flag is set only after both.
                eng_lib.SendMessage(h_ce, DshConst.WM_CE_END, 0, 0);
                if (s6f11_loop_flag == 1)
                {
                    eng_lib.SendMessage(h_ce, DshConst.WM_CE_NEXT, 0, 0);
                }
                s6f11_end_flag = 1;
            }
            ce_info.Dispose();
            s6f11.Dispose();
        }

        /// <summary>
        /// Runs for non-blocking sends; being static, it works only through static fields and h_ce.
        /// Only EC_COMPLETE counts as a finished send; other statuses are just logged and leave
        /// s6f11_end_flag unchanged. It always returns 0.
        /// </summary>
        private static int callback_NotifyEvent(int end_status, UInt32 ceid, UInt32 upara)
        {
            OutLog("  ! S6F11 send Callback() end_status = " + end_status.ToString() + "\n");
            if (end_status == DshEngine.EC_COMPLETE)
            {
                s6f11_count += 1;
                eng_lib.SendMessage(h_ce, DshConst.WM_CE_END, 0, 0);
                if (s6f11_loop_flag == 1)
                {
                    eng_lib.SendMessage(h_ce, DshConst.WM_CE_NEXT, 0, 0);
                }
                // Unlike the thread path, the end flag is set before the result is displayed.
                s6f11_end_flag = 1;
                disp_send_result(ceid);
            }
            return (0);
        }

        /// <summary>
        /// Mode 0 waits for each completion before the next send; modes 1 to 8 send on every tick
        /// while looping, capped by a count.
        /// </summary>
        private void timer1_Tick(object sender, System.EventArgs e)
        {
            if (cbWaitMode.SelectedIndex == 0)
            {
                // Clears the flag before sending, so a later tick sends only after this send's
                // completion sets it again.
                if ((s6f11_end_flag == 1) && (s6f11_loop_flag == 1))
                {
                    s6f11_end_flag = 0;
                    if (cbId.SelectedIndex >= (id_count - 1)) cbId.SelectedIndex = 0;
                    btnNEvent_Click(sender, e);
                }
                return;
            }

            //**** for S6F12 wait mode

            if (s6f11_loop_flag == 1)
            {
                s6f11_end_flag = 0;
                if (cbId.SelectedIndex >= (id_count - 1)) cbId.SelectedIndex = 0;

                int stop_count = 0;
                int no_stop = 0;
                // Index 1 to 8 maps to the cap shown in the list, for example index 4 gives 50
                // sends.
                int wait_mode = cbWaitMode.SelectedIndex;
                OutLog("m=" + wait_mode.ToString());
                switch (wait_mode)  // "S6F12 待ちなしで  5 回で停止" など
                {
                    case 0:
                        s6f11_end_flag = 1;
                        s6f11_count = 0;
                        c_count = 0;
                        no_stop = 1;
                        break;
                    case 1:
                        stop_count = 5; break;
                    case 2:
                        stop_count = 10; break;
                    case 3:
                        stop_count = 20; break;
                    case 4:
                        stop_count = 50; break;
                    case 5:
                        stop_count = 100; break;
                    case 6:
                        stop_count = 150; break;
                    case 7:
                        stop_count = 200; break;
                    case 8:
                        stop_count = 500; break;
                }

                // Reached only for wait modes 1 to 8, which send on every tick without waiting for
                // a reply. With stop_count = 5, ticks 1 to 5 send with c_count 1 to 5, and tick 6 (c_count
                // 6 > 5) stops the loop without sending.
                if (no_stop == 0)
                {
                    c_count += 1;
                    OutLog("##c_count=" + c_count.ToString() + "  cn=" + stop_count.ToString());
                    if (c_count > stop_count)
                    {
                        s6f11_loop_flag = 0;
                        s6f11_end_flag = 1;
                        c_count = 0;
                        btnContS6F11.Text = "連続送信開始";
                        return;
                    }
                    else
                    {
                        s6f11_end_flag = 1;
                    };
                }

                btnNEvent_Click(sender, e);
            }
        }

        private void btnContS6F11_Click(object sender, System.EventArgs e)
        {
            // Stop: the timer is halted and the wait mode reset to 0.
            if (s6f11_loop_flag == 1)
            {
                timer1.Enabled = false;
                cbWaitMode.SelectedIndex = 0;
                s6f11_loop_flag = 0;
                btnContS6F11.Text = "連続送信開始";
            }
            else
            {
                // Start: count reset, and s6f11_end_flag set to 1 so the first tick in mode 0
                // sends at once.
                s6f11_count = 0;
                txtCount.Text = s6f11_count.ToString();
                btnContS6F11.Text = "連続送信停止";
                s6f11_loop_flag = 1;
                s6f11_end_flag = 1;
                // timer_interval_ms is 10, so the timer asks for a tick every 10 milliseconds.
                timer1.Interval = timer_interval_ms;
                timer1.Enabled = true;
            }
        }

        /// <summary>
        /// Static so the callback and send thread can call it; it uses its own DshCE so the form's
        /// obj_info is not changed. In mode 1 it also prints the content when get_content returns
        /// EC_OK.
        /// </summary>
        private static void disp_send_result(UInt32 ceid)
        {
            DshCeContent ce;
            DshCE obj_info = new DshCE();
            int rval;

            obj_info.set_ceid(ceid);
            OutLog("    ceid = " + ceid.ToString() + "  " + obj_info.name + "\n");
            if (disp_ce_mode == 1)
            {
                ce = new DshCeContent();
                rval = obj_info.get_content(out ce);
                if (rval == DshCE.EC_OK)
                {
                    disp_ce_info.disp_DshCeContent(ref ce);
                }
                ce.Dispose();
            }
            obj_info.Dispose();

            OutLog("\n");
        }
        [PermissionSet(SecurityAction.Demand, Name = "FullTrust")]
        protected override void WndProc(ref Message m)
        {
            // Every message, handled here or not, still goes on to base.WndProc.
            switch (m.Msg)
            {
                case DshConst.WM_CE_NEXT:
                    //**** Auto Continue Mode
                    bump_ceid_index();
                    break;
                case DshConst.WM_CE_END:
                    txtCount.Text = s6f11_count.ToString();
                    break;
                // On formDgv.WM_DGV_CLOSED the button is re-enabled and the reference dropped;
                // until then btnShowDgv stays disabled, so this form opens one list window at a
                // time.
                case formDgv.WM_DGV_CLOSED:
                    btnShowDgv.Enabled = true;
                    f_dgv = null;
                    break;
            }
            base.WndProc(ref m);
        }

        public void bump_ceid_index()
        {
            // Steps through cbCeid and wraps: with id_count 3, index 2 goes to 0 and index 0 to 1.
            if (cbCeid.SelectedIndex >= (id_count - 1)) cbCeid.SelectedIndex = 0;
            else cbCeid.SelectedIndex = cbCeid.SelectedIndex + 1;
        }
        
        private void cbCeDisp_SelectedIndexChanged(object sender, EventArgs e)
        {
            // 0 is 簡単 (id and name only), 1 is 詳細 (content too); read by disp_send_result.
            disp_ce_mode = cbCeDisp.SelectedIndex;
        }

        private void btnShowDgv_Click(object sender, EventArgs e)
        {
            f_dgv = new formDgv();
            f_dgv.f_caller = this;
            f_dgv.set_XDGV(formDgv.XDGV_CE);
            btnShowDgv.Enabled = false;
            f_dgv.Show();
        }

        private void post_closing()
        {
            // Does nothing when no list window is open.
            if (f_dgv != null) f_dgv.close_flag = 1;
        }
    }

    /// <summary>
    /// formCE's own window messages (sent to itself from the send thread and the callback) and
    /// the upara of its S6F11 send.
    /// </summary>
    static class DshConst
    {
        public const int WM_CE_END      = 3040;     // count box update
        public const int WM_CE_NEXT     = 3041;     // next CEID (continuous send)
        public const int EVT_CE_S6F11   = 611;
    }
}
