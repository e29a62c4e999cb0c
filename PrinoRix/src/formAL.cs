/*
 * A tool window that lists the alarm IDs known to DshAlarm, reads and sets one alarm's properties,
 * and sends S5F1 alarm reports. Every info button first calls get_id, which points the shared
 * obj_info at the alarm chosen in cbId. A send either runs as a non-blocking send that ends in the
 * static callback_NotifyAlarm, or runs blocking on a worker thread. Both completion paths raise
 * s5f1_count and send AL and AL_NEXT_INDEX window messages to h_AL, which WndProc handles on the
 * UI thread. For continuous sending, timer1 polls every 100 ms and sends again each time a
 * completion has set s5f1_end_flag.
 */
using System;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows.Forms;
using DshEngClass;

namespace PrinoRix
{
    public partial class formAL : Form
    {
        /// <summary>
        /// Capacity of id_list and name_list, and the limit passed to get_id_list.
        /// </summary>
        private const int MAX_ID = 256;

        //MainFormハンドル
        public static formMain fm = null;
        /// <summary>
        /// Static so the static callback and disp_send_result can reach the forms without an
        /// instance.
        /// </summary>
        public static formAL f_AL = null;
        /// <summary>
        /// Target window for the AL and AL_NEXT_INDEX messages sent by the completion paths.
        /// </summary>
        public static IntPtr h_AL;

        /// <summary>
        /// id_list and name_list are parallel arrays, and both combo boxes are filled from them in
        /// the same order, so combo index i maps to id_list[i].
        /// </summary>
        uint[] id_list = new uint[MAX_ID];
        string[] name_list = new string[MAX_ID];
        /// <summary>
        /// Number of valid entries in the arrays, set in Load; zero leaves both combo boxes empty.
        /// </summary>
        int id_count;
        /// <summary>
        /// One DshAlarm reused by all info buttons and repointed by get_id; disposed when the form
        /// closes.
        /// </summary>
        DshAlarm obj_info;


        //アラームリストの情報表示
        formDgv f_dgv;

        //S5F1連続送信用変数
        static int s5f1_end_flag = 0;
        /// <summary>
        /// Completed sends since the last start of continuous sending, shown in txtS5F1Count.
        /// </summary>
        static int s5f1_count = 0;
        /// <summary>
        /// 1 while continuous sending runs; the timer sends only when this and s5f1_end_flag are
        /// both 1.
        /// </summary>
        static int s5f1_loop_flag = 0;

        /// <summary>
        /// cbOccurRecovery's index (0 復旧, 1 発生), passed as the alarm state to send and send_wait.
        /// </summary>
        static int al_flag = 0;

        /// <summary>
        /// Held in a static field so the delegate stays reachable for as long as a send given it
        /// may still call back.
        /// </summary>
        static DshCallback.callback_s5f1 cback_s5f1 = new DshCallback.callback_s5f1(callback_NotifyAlarm);


        public formAL()
        {
            InitializeComponent();
        }

        private void formAL_Load(object sender, EventArgs e)
        {
            this.Top = 0;

            // The owner must be a formMain, or this cast throws.
            fm = (formMain)this.Owner;
            f_AL = this;
            h_AL = this.Handle;

            this.Left = fm.Left + fm.Width;

            //送信ﾓｰﾄﾞ:非ﾌﾞﾛｯｸ
            cbOnOff.SelectedIndex = 1;

            //アラーム数取得（使用数取得）
            obj_info = new DshAlarm(0);
            // Fills the parallel arrays and returns how many entries are used.
            id_count = obj_info.get_id_list(id_list, name_list, MAX_ID);

            //選択初期値
            cbTarget.SelectedIndex = 0;

            cbId.Items.Clear();
            cbAlid.Items.Clear();

            // Setting cbId.SelectedIndex below raises cbId_SelectedIndexChanged, so the ALCD and
            // ALTX boxes show the first alarm as soon as the form loads.
            if (id_count > 0)
            {
                for (int cnt = 0; cnt < id_count; cnt++)
                {
                    cbId.Items.Add(name_list[cnt]);
                    cbAlid.Items.Add(name_list[cnt]);
                }
                //先頭
                cbId.SelectedIndex = 0;
                cbAlid.SelectedIndex = 0;
            }

            //復旧
            cbOccurRecovery.SelectedIndex = 1;

            //非ﾌﾞﾛｯｸﾓｰﾄﾞ
            cbBlock.SelectedIndex = 0;
        }

        private void formAL_FormClosing(object sender, FormClosingEventArgs e)
        {
            post_closing();
            // A continuous send ends with the window.
            s5f1_loop_flag = 0;
            // Disposed only here, so the info buttons must not run after closing.
            obj_info.Dispose();

            formMain.fm.btnAl.Enabled = true;
            class_form_info.reset_form_info(class_form_info.FX_AL);        
        }

        private void btnQuit_Click(object sender, EventArgs e)
        {
            this.Close();        
        }

        private void OutLog(string str)
        {
            fm.OutLog(str + "\n");
        }

        private uint get_id()
        {
            // Side effect: points obj_info at the selected alarm. The info buttons call this first
            // so the properties they read belong to that alarm. With nothing selected no alarm
            // has the id, so obj_info is invalid.
            uint id = cbId.SelectedIndex < 0 ? UInt32.MaxValue : id_list[cbId.SelectedIndex];
            obj_info.set_alid(id);
            if (obj_info.valid == false)
            {
                OutLog("!! alid invalid");
            }
            else
            {
                OutLog("** alid = " + id + " " + name_list[cbId.SelectedIndex]);
            }

            return id;
        }

        /// <summary>
        /// The count returned below is used only for this printout; id_count keeps the value from
        /// Load.
        /// </summary>
        private void btnGetList_Click(object sender, EventArgs e)
        {
            get_id();

            // Refreshes id_list and name_list in place.
            int cnt = obj_info.get_id_list(id_list, name_list, MAX_ID);
            OutLog("----- ALID List -----");
            for (int i = 0; i < cnt; i++)
            {
                // Pads the index to 3 and the ID to 5 characters to line up the columns.
                OutLog("   " + DshLib.LeftPad(i.ToString(), 3) + ". = " + DshLib.LeftPad(id_list[i].ToString(), 5) + " " + name_list[i] + "\n");
            }        
        }

        private void btnName_Click(object sender, EventArgs e)
        {
            uint id = get_id();

            OutLog(" id=" + DshLib.LeftPad(id.ToString(), 5) + "  name = " + obj_info.name);

        }

        private void btnSetEnable_Click(object sender, EventArgs e)
        {
            OutLog("----- aled set (on/off) -----");

            get_id();

            // Only index 0 means OFF; any other index, -1 included, gives ON.
            bool on = (cbOnOff.SelectedIndex == 0 ? false : true);
            // "全ALID" applies the setting to every ALID of the list.
            if (cbTarget.SelectedIndex == 1)
            {
                // After this loop obj_info points at the last ALID of the list, not the selected
                // one; the next button calls get_id again.
                for (int i = 0; i < id_count; i++)
                {
                    obj_info.set_alid(id_list[i]);
                    obj_info.set_enabled(on);
                }
            }
            else obj_info.set_enabled(on);

            if (on == true)
            {
                OutLog("    ON");
            }
            else
            {
                OutLog("    OFF");
            }
        }
        
        private void btnGetEnabled_Click(object sender, EventArgs e)
        {
            OutLog("----- aled get (on/off) -----");

            get_id();

            string str;

            if (obj_info.enabled == true)
            {
                str = "    ON";
            }
            else
            {
                str = "    OFF";
            }

            OutLog(str);

        }

        private void btnAlcd_Click(object sender, EventArgs e)
        {
            get_id();

            OutLog("   alcd = " + obj_info.alcd);
        }

        private void btnAltx_Click(object sender, EventArgs e)
        {
            get_id();

            OutLog("   altx = " + obj_info.altx);
        }

        private void btnCeOn_Click(object sender, EventArgs e)
        {
            get_id();
            uint ceid;

            ceid = obj_info.ce_on;
            // uint.MaxValue stands for no CEID linked to the alarm turning on.
            if (ceid == uint.MaxValue)
            {
                OutLog("    ceon = (none)");
            }
            else
            {
                OutLog("    ceon  = " + DshLib.LeftPad(ceid.ToString(), 5));
            }
        }

        private void btnCeOff_Click(object sender, EventArgs e)
        {
            get_id();

            uint ceid = obj_info.ce_off;
            if (ceid == uint.MaxValue)
            {
                OutLog("    ceoff = (none)");
            }
            else
            {
                OutLog("    ceoff = " + DshLib.LeftPad(ceid.ToString(), 5));
            }        
        }

        //*******************
        //  アラーム送信
        private void btnNAlarm_Click(object sender, EventArgs e)
        {
            int ei;

            // Nothing selected, for example when the list is empty; no send is made.
            if (cbAlid.SelectedIndex < 0)
            {
                OutLog("!! alid invalid");
                return;
            }
            uint alid = id_list[cbAlid.SelectedIndex];

            // Index 1 runs send_wait on a new thread so the UI stays responsive; otherwise send
            // returns at once and completion arrives through cback_s5f1.
            if (cbBlock.SelectedIndex == 1)         //ﾌﾞﾛｯｸﾓｰﾄﾞ
            {
                Thread thread = new Thread(new ParameterizedThreadStart(s5f1_thread));
                thread.Start(alid);
            }
            else                                    //非ﾌﾞﾛｯｸﾓｰﾄﾞ
            {
                DshS5F1Send s5f1 = new DshS5F1Send(alid);

                ei = s5f1.send(al_flag, cback_s5f1, 501);


                OutLog("  send_s5f1() alid  = " + alid + "  " + name_list[cbAlid.SelectedIndex]);
                OutLog("    ei = " + ei);

                // The ALTX is copied to unmanaged ANSI memory, its pointer goes with the ALC
                // message, and the memory is freed right after SendMessage returns.
                if (DshWpInfo.wp_monitor != null)
                {
                    DshAlarm alarm = new DshAlarm(alid);
                    IntPtr wp = Marshal.StringToCoTaskMemAnsi(alarm.altx);
                    WinAPI.SendMessage(DshWpInfo.wp_monitor.Handle, (int)AL_MSG.ALC, wp, 0);
                    Marshal.FreeCoTaskMem(wp);
                }

                s5f1.Dispose();
            }
        }

        //スレッド(ﾌﾞﾛｯｸﾓｰﾄﾞ)
        private void s5f1_thread(object para)
        {
            // para is the boxed uint alid started by btnNAlarm_Click.
            uint alid = Convert.ToUInt32(para);

            DshAlarm alarm = new DshAlarm(alid);

            DshS5F1Send s5f1_send = new DshS5F1Send();

            int ei = s5f1_send.send_wait(alid, al_flag);

            OutLog("  S5F1 send_wait() alid=" + alid + "  " + alarm.name);
            if (al_flag == 0) OutLog("    alarm OFF");
            else OutLog("    alarm ON");
            OutLog("    ei = " + ei);

            // On any other ei s5f1_end_flag stays 0, so the timer sends nothing more until
            // continuous sending is restarted.
            if(ei == DshEngine.EC_OK)
            {
                disp_send_result(alid);

                // The same completion steps as the non-blocking callback, so both modes drive the
                // loop and the counter the same way. Send threads can end together, so the count is
                // raised atomically.
                Interlocked.Increment(ref s5f1_count);

                //表示
                eng_lib.SendMessage(h_AL, (int)AL_MSG.AL, 0, 0);

                if (s5f1_loop_flag == 1)
                {
                    //alid + index
                    eng_lib.SendMessage(h_AL, (int)AL_MSG.AL_NEXT_INDEX, 0, 0);

                }
                s5f1_end_flag = 1;

            }

            alarm.Dispose();
            s5f1_send.Dispose();
        }



        /// <summary>
        /// Static, so it uses only the static fm, h_AL and counters. Only EC_COMPLETE counts as a
        /// finished send; other statuses are logged only.
        /// </summary>
        private static int callback_NotifyAlarm(int end_status, uint alid, uint upara)
        {
            fm.OutLog("  ! NotifyAlarmCallback() end_status = " + end_status + "\n");

            if (end_status == DshEngine.EC_COMPLETE)
            {
                disp_send_result(alid);

                s5f1_count++;

                //表示
                eng_lib.SendMessage(h_AL, (int)AL_MSG.AL, 0, 0);

                if (s5f1_loop_flag == 1)
                {
                    //alid + index
                    eng_lib.SendMessage(h_AL, (int)AL_MSG.AL_NEXT_INDEX, 0, 0);
                }
                s5f1_end_flag = 1;

            }
            return 0;        
        }

        /// <summary>
        /// Interval is 100 ms. It advances cbId, which refreshes the info boxes; the alarm sent is
        /// cbAlid's, which AL_NEXT_INDEX advances.
        /// </summary>
        private void timer1_Tick(object sender, EventArgs e)
        {
            //S5F1連続送信
            if (s5f1_end_flag == 1 && s5f1_loop_flag == 1)
            {
                // Cleared before sending so each completion triggers one send only.
                s5f1_end_flag = 0;

                // Wraps at the end: with id_count = 4, index 3 goes to 0 and index 1 goes to 2.
                if (cbId.SelectedIndex >= id_count - 1)
                {
                    cbId.SelectedIndex = 0;
                }
                else
                {
                    cbId.SelectedIndex = cbId.SelectedIndex + 1;
                }

                btnNAlarm_Click(sender, e);
            }
        }

        //S5F1連続送信開始
        private void btnContS5F1_Click(object sender, EventArgs e)
        {
            // The same button toggles: stopping turns off the timer and the loop flag.
            if (s5f1_loop_flag == 1)
            {
                timer1.Enabled = false;
                s5f1_loop_flag = 0;
                btnContS5F1.Text = "連続送信開始";
            }
            else
            {
                s5f1_count = 0;
                txtS5F1Count.Text = s5f1_count.ToString();

                btnContS5F1.Text = "連続送信停止";
                s5f1_loop_flag = 1;
                // Set to 1 so the first tick sends at once without waiting for a completion.
                s5f1_end_flag = 1;

                timer1.Interval = 100;
                timer1.Enabled = true;
            }

        }

        /// <summary>
        /// Builds its own DshAlarm rather than using obj_info, so it needs no instance and leaves
        /// the selected alarm untouched.
        /// </summary>
        private static void disp_send_result(uint alid)
        {
            DshAlarm info = new DshAlarm();
            info.set_alid(alid);

            fm.OutLog("    alid = " + alid + "  " + info.name + "\n");
            fm.OutLog("    alcd = " + info.alcd + " altx = " + info.altx);

            info.Dispose();

            fm.OutLog("\n");

        }

        //******************
        //WndProcオーバーライド
        //
        [System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name = "FullTrust")]
        protected override void WndProc(ref Message m)
        {
            // WndProc runs on the window's own thread, so the controls are changed here rather
            // than on the sending threads. Every message still goes on to base.WndProc.
            switch (m.Msg)
            {
                case (int)AL_MSG.AL_NEXT_INDEX:
                    bump_alid_index();
                    break;

                case (int)AL_MSG.AL:
                    txtS5F1Count.Text = s5f1_count.ToString();
                    break;

                //formDgvがcloseしたときのメッセージ		
                case formDgv.WM_DGV_CLOSED:
                    // The table view has closed: another may be opened and the reference is
                    // dropped.
                    this.btnShowDgv.Enabled = true;
                    this.f_dgv = null;
                    break;
            }
            base.WndProc(ref m);
        }

        //***********************
        //ｱﾗｰﾑ通知IndexのBUMP
        public void bump_alid_index()
        {
            // Wraps cbAlid the same way the timer wraps cbId.
            if (cbAlid.SelectedIndex >= id_count - 1)
            {
                cbAlid.SelectedIndex = 0;
            }
            else
            {
                cbAlid.SelectedIndex = cbAlid.SelectedIndex + 1;
            }
        }

        private void cbOccurRecovery_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Becomes -1 if the selection is cleared.
            al_flag = cbOccurRecovery.SelectedIndex;
        }

        private void cbId_SelectedIndexChanged(object sender, EventArgs e)
        {
            get_id();
            disp_info();
        }

        //ｱﾗｰﾑ情報表示
        private void disp_info()
        {
            // Relies on get_id having pointed obj_info at the selected alarm first; the quotes
            // make leading and trailing spaces in ALTX visible.
            txtAlcd.Text = obj_info.alcd.ToString();
            txtAltx.Text = "\"" + obj_info.altx + "\"";
        }

        private void btnShowDgv_Click(object sender, EventArgs e)
        {
            f_dgv = new formDgv();
            f_dgv.f_caller = this;

            //一覧表ｷｰ 6:ALARM 
            f_dgv.set_XDGV(formDgv.XDGV_AL);

            // Disabled so only one table view is open at a time. It is re-enabled on
            // WM_DGV_CLOSED.
            this.btnShowDgv.Enabled = false;
            f_dgv.Show();
        }

        private void post_closing()
        {
            if (this.f_dgv != null)
            {
                // The open table view is flagged rather than closed here.
                f_dgv.close_flag = 1;
                this.btnShowDgv.Enabled = true;
            }
        }
    }

    /// <summary>
    /// formAL's own window messages (count box update, next ALID) and the alarm text it sends to
    /// the WP monitor.
    /// </summary>
    enum AL_MSG
    {
        /// <summary>
        /// AL and AL_NEXT_INDEX are case labels in WndProc next to formDgv.WM_DGV_CLOSED, so a
        /// clash with that value would not compile.
        /// </summary>
        AL              = 3050,
        AL_NEXT_INDEX   = 3051,
        ALC             = 3052,
    }
}
