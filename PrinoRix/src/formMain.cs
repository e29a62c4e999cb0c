/*
 * Main window of a test program for an equipment-side SECS/HSMS engine wrapped by DshEngClass.
 * Start builds and starts the engine, then registers reserved variables, ID formats and messages,
 * starts polling, requests enable, and fills the variable, CE and alarm lists that the combo boxes
 * index into. Engine callbacks and worker threads never touch controls. They send text or state to
 * the window handle h_main with SendMessage, and WndProc turns those messages into log lines and
 * lamps. The Enable/Cancel/Disable availability lives in static flags that the 500 ms monitor
 * timer copies onto the buttons. Stop, or closing the form, stops the WP threads, then polling,
 * then the engine.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Threading;

namespace PrinoRix
{
    public partial class formMain : Form
    {
        /// <summary>
        /// These match the item order of cbSendMode. Index 0 ("non-block") sends with a completion
        /// callback; btnS6F11_Click and btnS5F1_Click take the blocking worker-thread path for any
        /// other index.
        /// </summary>
        private const int X_MODE_CALLBACK   = 0;
        private const int X_MODE_WAIT       = 1;

        /// <summary>
        /// This is the pause between the two reads in btnRefresh_Click and btnGetVal_Click. It is
        /// spent in Thread.Sleep on the UI thread, so the window does not respond for that second.
        /// </summary>
        private const int T_DELAY           = 1000;             // to monitor delay ms

        /// <summary>
        /// These are the indexes of cbVSel's items (EC, SV, DVVAL, V (all)). get_v_value,
        /// set_v_value, get_vid_name and the button handlers switch on cbVSel.SelectedIndex with
        /// these values, so the item order and these numbers must stay in step.
        /// </summary>
        private const int X_EC              = 0;
        private const int X_SV              = 1;
        private const int X_DV              = 2;
        private const int X_V               = 3;
        private const int X_S5F1            = 4;
        private const int x_S6F11           = 5;

        /// <summary>
        /// This is the capacity of each ID and name array below. It is also passed to every
        /// get_id_list call as the most entries to return, so a count read back never exceeds 256.
        /// </summary>
        private const int MAX_ID            = 256;
        /// <summary>
        /// Log trimming works in blocks: when LogList goes past 3000 lines, the 500 oldest are
        /// dropped at once (see put_txtLog).
        /// </summary>
        private const int MAX_LOG_LINE      = 3000;
        private const int LOG_MARGINE       = 500;

        /// <summary>
        /// These are private window messages handled in WndProc. WM_log carries an ANSI string
        /// pointer in wParam; WM_comm turns the communication lamp on.
        /// </summary>
        private const int WM_log            = 0x834;
        private const int WM_comm           = 0x835;

        /// <summary>
        /// Sent by the WP threads: wParam 1 while the load, proc or unload WP works on a carrier,
        /// 0 when it is idle again. WM_WP_END comes when the unload WP ended the cycle after an end
        /// reservation.
        /// </summary>
        internal const int WM_WP_END         = 3013;
        internal const int WM_WP_LOAD        = 3020;
        internal const int WM_WP_PROC        = 3021;
        internal const int WM_WP_UNLOAD      = 3022;

        // for Log Monitor2 start
        private const string LogMonEXE      = @"..\logmon2\logmon2.exe";

        // for Log Monitor2 end 

        private static string COMM_DEF          = "\\DshEng4\\cnf\\comm.def";
        /// <summary>
        /// Like COMM_DEF, this path starts with a backslash, so Windows resolves it from the root
        /// of the current drive, not from the program folder.
        /// </summary>
        private static string EQUIP_CNF         = "\\DshEng4\\cnf\\equip.cnf";

        // callback related -----------
        private static DshEngClass.DshCallback.callback_enable      cback_enable     = callback_enable;
        /// <summary>
        /// The callback delegates are held in static fields, and the same instances are passed on
        /// every enable and send call, so they stay referenced for the program's whole life while
        /// the engine may still call them. The S6F11 and S5F1 callbacks only log end_status.
        /// </summary>
        private static DshEngClass.DshCallback.callback_s6f11       cback_s6f11      = callback_NotifyEvent;
        private static DshEngClass.DshCallback.callback_s5f1        cback_s5f1       = callback_AlarmSend;
        // ----------------------------

        private DshEngClass.DshEngine   eng_class;
        /// <summary>
        /// fm and h_main are set once in formMain_Load. Static callbacks and worker threads have no
        /// instance, so they reach the window through these, and h_main is the target of every
        /// SendMessage.
        /// </summary>
        public  static formMain         fm;             // for callback function use
        private static IntPtr           h_main;         // for callback function use

        /// <summary>
        /// Started in start_engine before its poll_event is handed to eng_class.start_poll, and
        /// stopped in btnStop_Click before the engine is stopped.
        /// </summary>
        public poll poll_class = new poll();

        // for the test forms ----------------
        /// <summary>
        /// The program's folder: formDgv keeps its timer_*.txt here, and the backup folder is this
        /// path with "bin" replaced by "backup".
        /// </summary>
        public string BASE_DIR              = Application.StartupPath;
        /// <summary>
        /// Created in formMain_Load and stopped in formMain_FormClosing.
        /// </summary>
        public dsh_class_timer dsh_timer;           // send_S6F11 (block) 用 timer

        private formDebug f_debug;                  // one instance, hidden on close
        /// <summary>
        /// Created and shown in formMain_Load and closed only in formMain_FormClosing; put_txtLog
        /// mirrors each log line to it once it exists.
        /// </summary>
        private formLog f_log;
        /// <summary>
        /// Non-null while a report grid is open. WndProc clears it on WM_DGV_CLOSED, and that is
        /// also what lets btnRpDgv open a new grid.
        /// </summary>
        private formDgv f_dgv;                      // report grid

        /// <summary>
        /// Load WP states in which a host S3F17 moves the cycle on (s3f17_proc): ID verification
        /// and slot map verification.
        /// </summary>
        public enum CYCLE
        {
            CS_WAIT_FOR_HOST            = DshWpInfo.SOPE_PORT_ASSOCIATED,
            CS_WAIT_FOR_CARRIERREMOVED  = DshWpInfo.SOPE_SLOTMAP_VERIFY_END
        }

        /// <summary>
        /// Values of formCE.disp_ce_mode: CE id only, or the id with the report content.
        /// </summary>
        public enum CE_CONTENT_KIND
        {
            CE_ID_ONLY      = 0,
            CE_INOUT_BIT    = 1
        }
        // ----------------------------------

        // test purpose use -------------------
        private bool eng_active             = false;
        /// <summary>
        /// These are parallel arrays per kind: entry x of an ID list and entry x of the matching
        /// name list describe one variable. Combo box item x is name x, so a combo's SelectedIndex
        /// indexes both arrays. Only the first *_count entries are filled.
        /// </summary>
        private uint[] ecid_list            = new uint[MAX_ID];
        private uint[] svid_list            = new uint[MAX_ID];
        private uint[] dvid_list            = new uint[MAX_ID];
        private uint[] vid_list             = new uint[MAX_ID];
        private uint[] alid_list            = new uint[MAX_ID];
        private uint[] ceid_list            = new uint[MAX_ID];

        private string[] ec_name_list       = new string[MAX_ID];
        private string[] sv_name_list       = new string[MAX_ID];
        private string[] dv_name_list       = new string[MAX_ID];
        private string[] v_name_list        = new string[MAX_ID];
        private string[] al_name_list       = new string[MAX_ID];
        private string[] ce_name_list       = new string[MAX_ID];

        /// <summary>
        /// These are the counts returned by get_id_list, read again on every engine start. Every
        /// loop over the lists stops at these counts, not at MAX_ID.
        /// </summary>
        private int ecid_count              = 0;
        private int svid_count              = 0;
        private int dvid_count              = 0;
        private int vid_count               = 0;
        private int alid_count              = 0;
        private int ceid_count              = 0;

        /// <summary>
        /// Holds the same lines as txtLog, each ending in CRLF. It is the buffer txtLog is rebuilt
        /// from after trimming.
        /// </summary>
        public static ListBox LogList = new ListBox();
        /// <summary>
        /// Incremented once per line by put_txtLog and reset by InitLog.
        /// </summary>
        private static int log_count = 0;

        // Enable/Cancel/Disable button's state
        
        private static bool state_btnEnable = false;
        /// <summary>
        /// Callbacks and click handlers change these three flags through set_btnEnableState. The
        /// buttons follow them only when btnEnableControl runs, on each monitor timer tick and once
        /// in formMain_Load, so a change can take up to one 500 ms interval to show.
        /// </summary>
        private static bool state_btnCancel = false;
        private static bool state_btnDisable = false;

        /// <summary>
        /// Passed to eng_class.disable and kept in a static field like the other callback
        /// delegates, so one instance stays referenced.
        /// </summary>
        private static DshEngClass.DshCallback.callback_disable cback_disable = callback_disable;

        // ----------------------------------

        [DllImport("USER32.dll", EntryPoint = "SendMessage")]
        public static extern IntPtr SendMessage(IntPtr hWnd,int msg, int wp, int lp);

        /// <summary>
        /// The four overloads bind the same SendMessage entry and differ only in whether wParam and
        /// lParam are marshalled as int or IntPtr; the log path uses the IntPtr wParam form to pass
        /// a string pointer. SendMessage returns only after the target window has handled the
        /// message, which is why every sender here frees its string right after the call.
        /// </summary>
        [DllImport("USER32.dll", EntryPoint = "SendMessage")]
        public static extern IntPtr SendMessage(IntPtr hWnd, int msg, IntPtr wp, int lp);

        [DllImport("USER32.dll", EntryPoint = "SendMessage")]
        public static extern IntPtr SendMessage(IntPtr hWnd, int msg, int wp, IntPtr lp);

        [DllImport("USER32.dll", EntryPoint = "SendMessage")]
        public static extern IntPtr SendMessage(IntPtr hWnd, int msg, IntPtr wp, IntPtr lp);

        /// <summary>
        /// The entry point is given by its stdcall-decorated name for one 4-byte argument;
        /// btnS1F1Option_Click is the caller and passes 1.
        /// </summary>
        [DllImport("dsheng4.dll", EntryPoint = "_EngSetS1F1_OPTION@4", CharSet=CharSet.Ansi)]
        public static extern void EngSetS1F1_OPTION(int flag);

        /// <summary>
        /// Builds the controls only; the engine is created when Start is clicked, not here.
        /// </summary>
        public formMain()
        {
            InitializeComponent();
        }

        private void formMain_Load(object sender, EventArgs e)
        {
            // fm and h_main must be set before anything logs, because OutLog sends WM_log to
            // h_main. Reading Handle also creates the window handle if it does not exist yet.
            fm = this;
            h_main = this.Handle;
            
            // This is the state with no engine: only Start is usable and both lamps are dark.
            btnStart.Enabled        = true;
            btnStop.Enabled         = false;
    
            lampHSMS.BackColor      = Color.DarkGray;
            lampComm.BackColor      = Color.DarkGray;

            InitLog();      // Initialize log.

            // The HTML export's viewer, when App.config names one.
            string viewer = System.Configuration.ConfigurationManager.AppSettings["IEProgram"];
            // The viewer is handed to PrilavelDgvHtml only when the key is present; otherwise
            // nothing is set.
            if (viewer != null) ValreTec.PrilavelDgvHtml.SetIEProgram(viewer);

            // formLog shows and saves every line put_txtLog writes.
            f_log = new formLog();
            f_log.fm = this;
            f_log.Show();
            f_log.init_log(f_log.Handle);
            this.Left = 0;
            this.Top = 0;
            f_log.Left = this.Width;                    // beside this window; test forms open over it

            dsh_timer = new dsh_class_timer();

            class_product_info.display_product_info(this);

            // Every engine-dependent control starts disabled, and btnStart_Click enables them once
            // start_engine succeeds. Index 0 of cbDataFormat is the "std : U4" choice and index 0
            // of cbBackup is "all".
            grpForm.Enabled = false;
            grpWp.Enabled = false;
            btnRpDgv.Enabled = false;
            cbDataFormat.SelectedIndex = 0;
            cbBackup.SelectedIndex = 0;

            grpV.Enabled = false;
            grpS6F11.Enabled = false;
            grpS5F1.Enabled = false;

            // No Enable/Cancel/Disable button is usable before the engine runs. btnEnableControl
            // is called directly here because the monitor timer is not running yet.
            set_btnEnableState(false, false, false);

            btnEnableControl();

            // Index 0 is the callback (non-block) send mode.
            cbSendMode.SelectedIndex = 0;

            btnStart.Focus();
        }

        private void formMain_FormClosing(object sender, FormClosingEventArgs e)
        {
            // The timer goes first so that no tick reads the engine or touches controls during
            // shutdown.
            timer_monitor.Enabled = false;
            // The WP threads stop before the forms they report to close, and the test forms close
            // while the engine they use still runs. formDebug only hides unless close_enable.
            class_wp_ope.stop_WP(this, eng_class);
            formDebug.close_enable = true;
            class_form_info.close_all_form();
            if(f_dgv != null)
            {
                // close_flag 1 is set before Close, the same way formLog gets tag 2 below, so the
                // grid closes together with the main window.
                f_dgv.close_flag = 1;
                f_dgv.Close();
            }
            // When the engine is still running, this runs the same teardown as the Stop button, so
            // the engine stops before dsh_timer and formLog are shut down.
            if(eng_active) btnStop_Click(sender, e);

            dsh_timer.stop_timer();
            f_log.tag = 2;          // formLog closes only with tag 2
            f_log.Close();
        }

        private void btnStart_Click(object sender, EventArgs e)
        {
            // start_engine returns a negative value when the engine could not start or its
            // reserved variables could not be set. In that case it has already logged the reason
            // and no control changes here.
            int ei = start_engine();
            if(ei < 0) return;

            OutLog("* engine start OK ");

            btnStart.Enabled = false;
            btnStop.Enabled  = true;

            grpV.Enabled = true;
            grpS6F11.Enabled = true;
            grpS5F1.Enabled = true;

            grpForm.Enabled = true;
            grpWp.Enabled = true;
            btnWpStart.Enabled = true;
            btnWpStop.Enabled = false;
            // Only one report grid may be open at a time: the button stays off while f_dgv still
            // refers to an open grid.
            btnRpDgv.Enabled = (f_dgv == null);
            cbDataFormat.Enabled = false;       // applied at start only

            // The lists are read before eng_active becomes true, so the change events raised while
            // the combo boxes are filled do not yet try to read a value. The explicit
            // cbV_SelectedIndexChanged call at the end then shows the first variable's value once
            // everything is in place.
            setup_V_group();
            setup_CE_group();
            setup_AL_group();

            // From here on the monitor timer drives the HSMS lamp and the Enable/Cancel/Disable
            // buttons.
            timer_monitor.Enabled   = true;
            eng_active              = true;

            cbV_SelectedIndexChanged(sender, e);
        }

        private void btnStop_Click(object sender, EventArgs e)
        {
            btnStop.Enabled = false;

            // The teardown order is WP threads first, since they use the engine, then polling,
            // then the engine itself.
            class_wp_ope.stop_WP(this, eng_class);
            poll_class.stop_poll();
            eng_class.stop();

            btnStart.Enabled = true;

            // The HSMS lamp is left to the monitor timer, which keeps running after Stop; only the
            // communication lamp is set dark here.
            lampComm.BackColor = Color.DarkGray;
            grpV.Enabled = false;
            grpS6F11.Enabled = false;
            grpS5F1.Enabled = false;

            // Open test forms stay open; their buttons keep their own state inside the group.
            grpForm.Enabled = false;
            // The WP lamps are set dark here directly rather than waiting for WP messages.
            grpWp.Enabled = false;
            lampWpLoad.BackColor = Color.DarkGray;
            lampWpProc.BackColor = Color.DarkGray;
            lampWpUnload.BackColor = Color.DarkGray;
            btnRpDgv.Enabled = false;
            cbDataFormat.Enabled = true;

            // All three flags are cleared, and the next timer tick disables the three buttons.
            set_btnEnableState(false, false, false);

            eng_active = false;

            OutLog("---- 停止しました。");
        }

        // ---- 以下、DLL使用 start -----

        private int start_engine()
        {
            // ei stays -1 unless every step up to the enable request succeeds. The while(true)
            // loop runs once and is left with break, so any failing step jumps straight to the
            // return.
            int ei = -1;

            while(true)
            {
                // A new engine object is built from the communication and equipment config files
                // on every start.
                eng_class = new DshEngClass.DshEngine(COMM_DEF, EQUIP_CNF);
                ei = eng_class.start(0);
                if(ei < 0)
                {
                    OutLog("??? DSHEng4 Engine start error = " + ei.ToString() );
                    break;
                }

                // If this fails, the engine that did start is stopped again before returning, so a
                // later Start can build a new one.
                ei = class_SetRsvdVar.set_reserved_variable(this, eng_class);
                if(ei < 0)
                {
                    OutLog("??? DSHEng4 Engine Reserved VID setting error = " + ei.ToString());
                    eng_class.stop();
                    break;
                }

                // ID formats chosen in cbDataFormat (index 2: U2, otherwise U4); the result is logged.
                class_DataFormat.setup_data_format(this, eng_class, cbDataFormat.SelectedIndex);

            // Base Message Handling Start ----  Caller側で使用しない場合は不要
                int mi = SECS2_MsgReg.set_SECS2_msg(this, eng_class);
                // A registration error is only logged; the start continues and still returns 0.
                if(mi != 0) OutLog("??? SECS2 message registration error = " + mi.ToString());
            // Base Message Handling End ------

                poll_class.start_poll();
                // poll_class is started first, and then its static poll_event is given to
                // eng_class.start_poll.
                eng_class.start_poll(poll.poll_event);

           /* Disable/Enable */
                eng_class.enable(cback_enable, 111);
                // While the enable request is pending only Disable is offered; callback_enable
                // sets the same state again when enable completes.
                set_btnEnableState(false, false, true);

                ei = 0;
                break;
            }
            return ei;
        }

        /// <summary>
        /// Runs when the enable request ends and touches no controls itself. The text goes to the
        /// log through WM_log and the lamp change goes through WM_comm. Only end_status EC_COMPLETE
        /// lights the communication lamp; any other status is just logged. EC_OK is returned to the
        /// engine in every case.
        /// </summary>
        private static int callback_enable(int end_status, uint upara)
        {
            IntPtr ip = Marshal.StringToCoTaskMemAnsi("  ! enable callback() end_status = " + end_status.ToString() + "\n");
            SendMessage(h_main, WM_log, ip, 0);
            Marshal.FreeCoTaskMem(ip);

            if (end_status == DshEngClass.DshEngine.EC_COMPLETE)
            {
                SendMessage(h_main, WM_comm, 1, 0);

                set_btnEnableState(false, false, true);
            }
            return DshEngClass.DshEngine.EC_OK;
        }

        /// <summary>
        /// Binds the engine's reserved CE, EC and SV variables to their IDs, one call after
        /// another. The first call that returns a negative value stops the chain: its name goes to
        /// the log and that negative value is returned. When every call succeeds, the method
        /// returns DV.RET_OK.
        /// </summary>
        private int set_reserved_vid()
        {
            string m_str = "";
            int ei = -1;

            while(true)
            {
                ei = eng_class.set_reserved_ceid(DshEngClass.DV.CEX_RSV_COMMUNICATING,
                                                 DshEngClass.DV.CEX_COMMUNICATING);
               if(ei < 0)
               {
                    m_str = "CEX_RSV_COMMUNICATING";
                    break;
               }

                ei = eng_class.set_reserved_ecid(DshEngClass.DV.ECX_RSV_MDLN,    DshEngClass.DV.ECX_MDLN);
                if(ei < 0)
                {
                    m_str = "ECX_RSV_MDLN";
                    break;
                }

                ei = eng_class.set_reserved_ecid(DshEngClass.DV.ECX_RSV_SOFTREV, DshEngClass.DV.ECX_SOFTREV);
                if(ei < 0)
                {
                    m_str = "ECX_RSV_SOFTREV";
                    break;
                }

                ei = eng_class.set_reserved_svid(DshEngClass.DV.SVX_RSV_CLOCK, DshEngClass.DV.SVX_CLOCK);
                if(ei < 0)
                {
                    m_str = "SVX_RSV_CLOCK";
                    break;
                }

                ei = eng_class.set_reserved_svid(DshEngClass.DV.SVX_RSV_COMMUNICATING, DshEngClass.DV.SVX_COMMUNICATING);
                if(ei < 0)
                {
                    m_str = "SVX_RSV_COMMUNICATING";
                    break;
                }

                ei = DshEngClass.DV.RET_OK;
                break;
            }

            if(ei < 0) OutLog("予約変数設定ｴﾗｰ : " + m_str);
            return ei;
        }

        /// <summary>
        /// Runs every 500 ms on the UI thread while the timer is enabled. The lamp is lime only in
        /// the HSMS selected state; every other state shows dark gray.
        /// </summary>
        private void timer_monitor_Tick(object sender, EventArgs e)
        {
            int state = eng_class.HSMS_selection_state;

            if(state == DshEngClass.DshEngine.HSMS_SEL_SELECTED)
                lampHSMS.BackColor = Color.Lime;
            else
                lampHSMS.BackColor = Color.DarkGray;

            // Copies the static Enable/Cancel/Disable flags, which callbacks may have changed
            // since the last tick, onto the buttons.
            btnEnableControl();
        }
    // ---- 以下、DLL使用 end -----

    // ---- 以下、テスト用の関数 start ----------------

        private void setup_V_group()
        {
            DshEngClass.DshEC ec;
            DshEngClass.DshSV sv;
            DshEngClass.DshDV dv;
            DshEngClass.DshV  v;

            cbVSel.SelectedIndex = 0;       // combobox selectのデフォルト値を Ecにセットしないと下二行でエラーになるため
        // EC
            ec = new DshEngClass.DshEC();
            // Each list object is used only to read its ID and name lists and is disposed at once.
            // The count it returns limits every later loop over these arrays.
            ecid_count = ec.get_id_list(ecid_list, ec_name_list, MAX_ID);
            ec.Dispose();

        // SV
            sv = new DshEngClass.DshSV();
            svid_count =  sv.get_id_list(svid_list, sv_name_list, MAX_ID);
            sv.Dispose();

        // DV
            dv = new DshEngClass.DshDV();
            dvid_count =  dv.get_id_list(dvid_list, dv_name_list, MAX_ID);
            dv.Dispose();

        // V
            v  = new DshEngClass.DshV();
            vid_count  =  v.get_id_list(vid_list, v_name_list, MAX_ID);
            v.Dispose(); 

        // Combo Box    
            setup_cbV();
        }

        /// <summary>
        /// Fills cbV with the names of the kind selected in cbVSel and shows the first name. Index
        /// 3 and any index outside 0..2, including -1, fall to the default case and list all V.
        /// </summary>
        private void setup_cbV()
        {
            cbV.Items.Clear();

            switch(cbVSel.SelectedIndex)
            {
                case X_EC:
                    for(int x = 0; x < ecid_count; x++)
                        cbV.Items.Add(ec_name_list[x]);
                    cbV.Text = ec_name_list[0];
                    break;

                case X_SV:
                    for(int x = 0; x < svid_count; x++)
                        cbV.Items.Add(sv_name_list[x]);
                    cbV.Text = sv_name_list[0];
                    break;

                case X_DV:
                    for(int x = 0; x < dvid_count; x++)
                        cbV.Items.Add(dv_name_list[x]);
                    cbV.Text = dv_name_list[0];
                    break;
        
                default:
                    for(int x = 0; x < vid_count; x++)
                        cbV.Items.Add(v_name_list[x]);
                    cbV.Text = v_name_list[0];
                    break;
            }
        }

        /// <summary>
        /// Prints the ID and name list of the selected kind to the log. As in setup_cbV, any index
        /// outside 0..2 prints the V list.
        /// </summary>
        private void disp_v_list()
        {
            switch(cbVSel.SelectedIndex)
            {
  
                case X_EC:
                    disp_id_list("EC", ecid_list, ec_name_list, ecid_count);
                    break;

                case X_SV:
                    disp_id_list("SV", svid_list, sv_name_list, svid_count);
                    break;

                case X_DV:
                    disp_id_list("DV", dvid_list, dv_name_list, dvid_count);
                    break;
        
                default:
                    disp_id_list("V ",  vid_list, v_name_list, vid_count);
                    break;
            }
        }

        /// <summary>
        /// This only acts while the engine runs. It reloads cbV for the new kind and shows the
        /// value of the selected entry without logging (sel_flag 1). Before start the lists are not
        /// loaded, so the change is ignored.
        /// </summary>
        private void cbVSel_SelectedValueChanged(object sender, EventArgs e)
        {
            if(eng_active)
            {
                setup_cbV();
                string v = get_v_value(cbVSel.SelectedIndex, 0, 1);
                txtVVal.Text = v;
            }
        }

        private void cbV_SelectedIndexChanged(object sender, EventArgs e)
        {
            if(eng_active)
            {
                string v = get_v_value(cbVSel.SelectedIndex, 0, 1);
                txtVVal.Text = v;
            }
        }

        private void btnVList_Click(object sender, EventArgs e)
        {
            disp_v_list();
        }

        /// <summary>
        /// With flag 0 and sel_flag 0, the value is read and also logged under a "Value GET"
        /// header.
        /// </summary>
        private void btnVGet_Click(object sender, EventArgs e)
        {
            string v = get_v_value(cbVSel.SelectedIndex, 0, 0);
            txtVVal.Text = v;
        }

        private void btnVSet_Click(object sender, EventArgs e)
        {
            set_v_value(cbVSel.SelectedIndex);
        }


        /// <summary>
        /// Reads the value of the variable cbV selects, of the kind given by index, and puts its
        /// text into txtVVal. flag only chooses the log header (GET or SET). sel_flag 1 skips the
        /// log and is used when a value is read only because the selection changed. An index
        /// outside X_EC..X_V reads nothing and returns an empty string.
        /// </summary>
        private string get_v_value(int index, 
                                   int flag,            // 0:Value get 1:Value set
                                   int sel_flag)        // 0:Value Get/Set  1:otherwise(select only)
        {
            string v = "";

            // cbV.SelectedIndex indexes the ID and name arrays directly, so cbV's items must be in
            // the same order as those arrays; setup_cbV keeps them in that order.
            int n = cbV.SelectedIndex;
            uint id = 0;
            string name = get_vid_name(index, n, out id);

            DshEngClass.DshEC ec;
            DshEngClass.DshSV sv;
            DshEngClass.DshDV dv;
            DshEngClass.DshV v_class;

            // A new object is made for the ID on each read and disposed at once. value and format
            // are taken from it, and nothing is kept between clicks.
            switch(index)
            {
                case X_EC:
                    ec = new DshEngClass.DshEC(id);
                    v = DshEngClass.DshLib.ptr_to_string(ec.value, ec.format);        // 変数値取得
                    ec.Dispose();
                    break;

                case X_SV:
                    sv = new DshEngClass.DshSV(id);
                    v = DshEngClass.DshLib.ptr_to_string(sv.value, sv.format);
                    sv.Dispose();
                    break;

                case X_DV:
                    dv = new DshEngClass.DshDV(id);
                    v = DshEngClass.DshLib.ptr_to_string(dv.value, dv.format);
                    dv.Dispose();
                    break;

                case X_V:
                    v_class = new DshEngClass.DshV(id);
                    v = DshEngClass.DshLib.ptr_to_string(v_class.value, v_class.format);
                    v_class.Dispose();
                    break;
            }

            // txtVVal is set here as well as by the callers, so every read also updates the box.
            txtVVal.Text = v;

            if(sel_flag == 0)
            {
                 if(flag == 0)
                    OutLog("----- Value GET -----");
                else
                    OutLog("----- Value SET -----");

                OutLog(" name  = " + name);
                OutLog(" value = " + v);
            }

            return v;
        }

        /// <summary>
        /// Converts the text in txtVVal to the variable's own format, stores it, then reads it
        /// back. Each object is created to learn the format and to set the value. The buffer from
        /// StringToFormatData is released here with FreeCoTaskMem. The method returns the text as
        /// typed, not what the engine kept.
        /// </summary>
        private string set_v_value(int index)
        {
            string v = txtVVal.Text;
            
            int n = cbV.SelectedIndex;
            uint id = 0;
            string name = get_vid_name(index, n, out id);

            int ei = -1;
            IntPtr value_ptr = IntPtr.Zero;

            DshEngClass.DshEC ec;
            DshEngClass.DshSV sv;
            DshEngClass.DshDV dv;
            DshEngClass.DshV v_class;

            // Each branch converts with the variable's own format, so the same text can be
            // converted differently depending on the kind.
            switch(index)
            {
                case X_EC:
                    ec = new DshEngClass.DshEC(id);
                    value_ptr = DshEngClass.DshLib.StringToFormatData(v, ec.format);           // 型変換
                    ei = ec.set_value(value_ptr);                                           // 変数値設定
                    ec.Dispose();
                    break;

                case X_SV:
                    sv = new DshEngClass.DshSV(id);
                    value_ptr = DshEngClass.DshLib.StringToFormatData(v, sv.format);           // 型変換
                    ei = sv.set_value(value_ptr);
                    sv.Dispose();
                    break;

                case X_DV:
                    dv = new DshEngClass.DshDV(id);
                    value_ptr = DshEngClass.DshLib.StringToFormatData(v, dv.format);           // 型変換
                    ei = dv.set_value(value_ptr);
                    dv.Dispose();
                    break;

                case X_V:
                    v_class = new DshEngClass.DshV(id);
                    value_ptr = DshEngClass.DshLib.StringToFormatData(v, v_class.format);      // 型変換
                    ei = v_class.set_value(value_ptr);
                    v_class.Dispose();
                    break;
            }

            // A negative result is only logged. The value is still read back below whenever a
            // buffer was made, so the log shows what the variable holds after a failed set.
            if(ei < 0)  OutLog("!! 設定ｴﾗｰ ei=" + ei.ToString() + " min, max値を確認をしてください。");
            if(value_ptr != IntPtr.Zero)
            {
                Marshal.FreeCoTaskMem(value_ptr);
                // flag 1 logs this read under the "Value SET" header, and the value read back
                // replaces the typed text in txtVVal.
                get_v_value(index, 1, 0);            // 値再取得
            }
           

            return v;
        }

        /// <summary>
        /// Shows the definition info of the selected variable through disp_v_info; its value is not
        /// read. An index outside X_EC..X_V does nothing.
        /// </summary>
        private void btnGetInfo_Click(object sender, EventArgs e)
        {
            int index = cbVSel.SelectedIndex;
            int n = cbV.SelectedIndex;
            uint id = 0;
            string name = get_vid_name(index, n, out id);

            switch(index)
            {
                case X_EC:
                    DshEngClass.DshEC ec = new DshEngClass.DshEC(id);
                    disp_v_info.disp_DshEC(ref ec);
                    ec.Dispose();
                    break;

                case X_SV:
                    DshEngClass.DshSV sv = new DshEngClass.DshSV(id);
                    disp_v_info.disp_DshSV(ref sv);
                    sv.Dispose();
                    break;

                case X_DV:
                    DshEngClass.DshDV dv = new DshEngClass.DshDV(id);
                    disp_v_info.disp_DshDV(ref dv);
                    dv.Dispose();
                    break;

                case X_V:
                    DshEngClass.DshV v = new DshEngClass.DshV(id);
                    disp_v_info.disp_DshV(ref v);
                    v.Dispose();
                    break;
            }
        }

        /// <summary>
        /// Maps a kind and a combo index to the ID (returned through id) and the name, taken from
        /// the parallel arrays. For a kind outside X_EC..X_V, the ID stays 0 and the name stays
        /// empty. cb_x must be a valid combo index, 0 to count-1, because it indexes the arrays
        /// directly.
        /// </summary>
        private string get_vid_name(int index, int cb_x, out uint id)
        {
            string m_str = "";
            id = 0;

            switch(index)
            {
                case X_EC:
                    id = ecid_list[cb_x];
                    m_str = ec_name_list[cb_x];
                    break;

                case X_SV:
                    id = svid_list[cb_x];
                    m_str = sv_name_list[cb_x];
                    break;

                case X_DV:
                    id = dvid_list[cb_x];
                    m_str = dv_name_list[cb_x];
                    break;
        
                case X_V:
                    id = vid_list[cb_x];
                    m_str = v_name_list[cb_x];
                    break;
            }

            return m_str;
        }

        // For S6F11 ---------------------------------------
        private void setup_CE_group()
        {
            // Reads the CE ID and name lists once per start. cbCE only gets items and a text when
            // there is at least one CE; with none it is left empty.
            DshEngClass.DshCE   ce = new DshEngClass.DshCE();
            ceid_count = ce.get_id_list(ceid_list, ce_name_list, MAX_ID);

            cbCE.Items.Clear();
            if(ceid_count > 0)
            {
                for(int x = 0; x < ceid_count; x++)
                    cbCE.Items.Add(ce_name_list[x]);
                cbCE.Text = ce_name_list[0];
            }
            ce.Dispose();
        }

        private void btnCEList_Click(object sender, EventArgs e)
        {
            disp_id_list("CE", ceid_list, ce_name_list, ceid_count);
        }

        private void btnLink_Click(object sender, EventArgs e)
        {
            // cbCE.SelectedIndex indexes ceid_list directly, because the combo items were added in
            // the same order.
            uint ceid = ceid_list[cbCE.SelectedIndex];

            DshEngClass.DshCE ce = new DshEngClass.DshCE(ceid);
            
            DshEngClass.DshCeContent content = new DshEngClass.DshCeContent();
            // content is disposed only when get_content returned EC_OK; any other result is just
            // logged.
            int ei = ce.get_content(out content);
            OutLog("  get_content() ei=" + ei.ToString());
            if(ei == DshEngClass.DshCE.EC_OK)
            {
                disp_ce_info.disp_DshCeContent(ref content);
                content.Dispose();
            }
            ce.Dispose();
        }

        
        private void btnS6F11_Click(object sender, EventArgs e)
        {
            int mode    = cbSendMode.SelectedIndex;
            int ceid_x  = cbCE.SelectedIndex;

            if(mode == X_MODE_CALLBACK) send_s6f11(ceid_x);
            else                        send_wait_s6f11(ceid_x);
        }

        /// <summary>
        /// This is the non-blocking send: send returns ei at once, and end_status arrives later in
        /// callback_NotifyEvent. 611 is the user parameter handed to the callback. The send object
        /// is disposed right after the call.
        /// </summary>
        private void send_s6f11(int ceid_index)
        {
            uint ceid = ceid_list[ceid_index];
            DshEngClass.DshS6F11Send class_sendS6f11 = new DshEngClass.DshS6F11Send(ceid);
            int ei = class_sendS6f11.send(cback_s6f11, 611);
            OutLog("  send_s6f11() ceid  = " + ceid.ToString() + "  " + ce_name_list[ceid_index]);
            OutLog("    ei = " + ei.ToString());
            class_sendS6f11.Dispose();
        }

        /// <summary>
        /// Receives the send's end_status, the CE ID and the user parameter, but logs only
        /// end_status. Like every callback here it logs through SendMessage, and it returns EC_OK.
        /// </summary>
        private static int callback_NotifyEvent(int end_status, uint ceid ,uint upara)
        {
            IntPtr ip = Marshal.StringToCoTaskMemAnsi("  ! S6F11 send Callback() end_status = " + 
                                                        end_status.ToString());
            SendMessage(h_main, WM_log, ip, 0);
            Marshal.FreeCoTaskMem(ip);
            
            return DshEngClass.DshEngine.EC_OK;
        }

        private void send_wait_s6f11(int ceid_index)
        {
            uint ceid = ceid_list[ceid_index];

        // block（待機）型は、S6F12のReplyが来るまで待機する為、Thread対応で処理する。
            Thread thread_handle = new Thread(new ParameterizedThreadStart(s6f11_thread));
            // The CE ID travels as the boxed thread argument, and s6f11_thread converts it back
            // with Convert.ToUInt32.
            thread_handle.Start(ceid);
        }

        /// <summary>
        /// Runs on its own thread, where send_wait blocks until the exchange ends. Since this is
        /// not the UI thread, both log lines go through SendMessage. SendMessage blocks until
        /// WndProc has copied each string, so each string is freed right after. The DshCE object is
        /// made only to get the name for the log line.
        /// </summary>
        private void s6f11_thread(object para)
        {
            uint ceid = Convert.ToUInt32(para);
            DshEngClass.DshCE       m_ce = new DshEngClass.DshCE(ceid);
            DshEngClass.DshS6F11Send m_class = new DshEngClass.DshS6F11Send(ceid);
            int ei = m_class.send_wait(ceid);

            IntPtr ip = Marshal.StringToCoTaskMemAnsi("  S6F11 send_wait() ceid =" + ceid.ToString() + "  " + m_ce.name);
            SendMessage(h_main, WM_log, ip, 0);
            Marshal.FreeCoTaskMem(ip);

            ip = Marshal.StringToCoTaskMemAnsi("    ei = " + ei.ToString());
            SendMessage(h_main, WM_log, ip, 0);
            Marshal.FreeCoTaskMem(ip);

            m_ce.Dispose();
            m_class.Dispose();
        }

        // For S5F1 ---------------------------------------
        private void setup_AL_group()
        {
            // Follows the same pattern as setup_CE_group, for alarms: cbAL is left empty when
            // there are none.
            DshEngClass.DshAlarm al = new DshEngClass.DshAlarm();

            alid_count = al.get_id_list(alid_list, al_name_list, MAX_ID);

            cbAL.Items.Clear();
            if(alid_count > 0)
            {
                for(int x = 0; x < alid_count; x++)
                    cbAL.Items.Add(al_name_list[x]);
                cbAL.Text =al_name_list[0];
            }
            al.Dispose();
        }

        private void btnALList_Click(object sender, EventArgs e)
        {
            disp_id_list("AL", alid_list, al_name_list, alid_count);
        }

        private void btnS5F1_Click(object sender, EventArgs e)
        {
            int mode    = cbSendMode.SelectedIndex;
            int alid_x  = cbAL.SelectedIndex;

            if(mode == X_MODE_CALLBACK) send_s5f1(alid_x);    
            else                        send_wait_s5f1(alid_x);
        }

        /// <summary>
        /// Sends S5F1 for the selected alarm with ALCD_SET, user parameter 611 and
        /// callback_AlarmSend. Only the immediate return value ei is logged here.
        /// </summary>
        private void send_s5f1(int alid_index)
        {
            uint alid = alid_list[alid_index];
            DshEngClass.DshS5F1Send s5f1_msg = new DshEngClass.DshS5F1Send(alid);
            int ei = s5f1_msg.send(DshEngClass.DshAlarm.ALCD_SET, cback_s5f1, 611);
            OutLog("  send_s5f1() alid  = " + alid.ToString() + "  " + al_name_list[alid_index]);
            OutLog("    ei = " + ei.ToString());
            s5f1_msg.Dispose();
        }

        /// <summary>
        /// Logs only end_status; alid and upara are received but not used.
        /// </summary>
        private static int callback_AlarmSend(int end_status, uint alid ,uint upara)
        {
            IntPtr ip = Marshal.StringToCoTaskMemAnsi("  ! S5F1 send Callback() end_status = " + 
                                                        end_status.ToString());
            SendMessage(h_main, WM_log, ip, 0);
            Marshal.FreeCoTaskMem(ip);
            
            return DshEngClass.DshEngine.EC_OK;
        }

        private void send_wait_s5f1(int alid_index)
        {
            uint alid = alid_list[alid_index];

        
            Thread thread_handle = new Thread(new ParameterizedThreadStart(s5f1_thread));
            // Same thread pattern as send_wait_s6f11: the alarm ID travels as the boxed thread
            // argument.
            thread_handle.Start(alid);
        }

        /// <summary>
        /// Blocks in send_wait with ALCD_SET on this worker thread, then logs the alarm's name and
        /// ei through WM_log. The DshAlarm object is created only to get its name.
        /// </summary>
        private void s5f1_thread(object para)
        {
            uint alid = Convert.ToUInt32(para);

            DshEngClass.DshAlarm       al = new DshEngClass.DshAlarm(alid);
            DshEngClass.DshS5F1Send    send_s5f1_wait = new DshEngClass.DshS5F1Send(alid);
            int ei = send_s5f1_wait.send_wait(alid,  DshEngClass.DshAlarm.ALCD_SET);

            IntPtr ip = Marshal.StringToCoTaskMemAnsi("  S5F1 send_wait() alid =" + alid.ToString() + "  " + al.name);
            SendMessage(h_main, WM_log, ip, 0);
            Marshal.FreeCoTaskMem(ip);

            ip = Marshal.StringToCoTaskMemAnsi("    ei = " + ei.ToString());
            SendMessage(h_main, WM_log, ip, 0);
            Marshal.FreeCoTaskMem(ip);

            al.Dispose();
            send_s5f1_wait.Dispose();
        }

        // For Disp Id List Ver2.2 ---------------
        private void disp_id_list(string caption, uint[] id_list, string[] name_list, int count)
        {
            string m_str;

            OutLog(" === " + caption + " ID & Name list ===");
            for(int x = 0; x < count; x++)
            {
                // Each entry becomes one log call: the index through LeftPad with 3, then the ID
                // through LeftPad with 5, then the name as stored.
                m_str =  "   " + DshEngClass.DshLib.LeftPad(x.ToString(), 3) + ". = ";
                m_str += DshEngClass.DshLib.LeftPad(id_list[x].ToString(), 5) + " ";
                m_str += name_list[x] +  "\n";

                OutLog(m_str);
            }
        }

        // For log init/put ----------------------------

        // ---- Log ----

        public void InitLog()
        {
            // Clears the visible log and its LogList buffer. formLog keeps everything it has
            // already received.
            txtLog.Clear();

            LogList.Items.Clear();
            log_count       = 0;
        }

        /// <summary>
        /// Every log line takes the WM_log route, even on the UI thread, so the same call works
        /// from callbacks and worker threads. The string is copied into unmanaged ANSI memory.
        /// Because SendMessage returns only after WndProc has run put_txtLog, the copy can be freed
        /// at once. Characters the ANSI code page cannot hold are replaced during the conversion.
        /// </summary>
        public void OutLog(string str)
        {
            IntPtr ip = Marshal.StringToCoTaskMemAnsi(str);
            SendMessage(h_main, WM_log, ip, 0);
            Marshal.FreeCoTaskMem(ip);
        }
        
        /// <summary>
        /// Appends CRLF and writes the line to txtLog, formLog and LogList. Once LogList holds more
        /// than MAX_LOG_LINE lines, the oldest LOG_MARGINE are removed and txtLog is rebuilt from
        /// the rest; for example, the 3001st line triggers the trim and leaves 2501 lines. It must
        /// run on the UI thread, and WndProc calls it for WM_log.
        /// </summary>
        public void put_txtLog(string str) // Listbox 
        {
            str += "\r\n";
            txtLog.AppendText(str);
            if(f_log != null) f_log.log(str);

            ++log_count;
            LogList.Items.Add(str);
            if(LogList.Items.Count > MAX_LOG_LINE)
            {
                for(int x = 0; x < LOG_MARGINE; x++)
                    LogList.Items.RemoveAt(0);  // 古いものから消していく
                txtLog.Clear();
                txtLog.Visible = false;          // 少し速くする為
                // The lines in LogList already end in CRLF, so they are appended unchanged.
                for(int x = 0; x < LogList.Items.Count; x++)
                     txtLog.AppendText(LogList.Items[x].ToString());
                txtLog.Visible = true;
            }
        }

        private void btnErase_Click(object sender, EventArgs e)
        {
            // Clears both log buffers; formLog is left untouched.
            InitLog();
        }
   
        [System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name = "FullTrust")]
        protected override void WndProc(ref Message m)
        {
            // Handles the private messages sent by OutLog, the engine callbacks, the worker
            // threads, the WP threads and formDgv. They all arrive here on the UI thread, so the
            // handlers below may touch controls.
            switch (m.Msg)
            {
                // The pointer belongs to the sender and stays valid only during this call, so the
                // text is copied into a managed string before the sender frees it.
                case WM_log:
                    put_txtLog(Marshal.PtrToStringAnsi(m.WParam));      // WParam は Ansi 1 Byte 毎に 割り当てられる用
                    break;  

                // WM_comm only ever turns the lamp on. It goes dark again in btnStop_Click or
                // after a successful disable.
                case WM_comm:
                    lampComm.BackColor = Color.Lime;
                    break;

                case WM_WP_LOAD:
                    // wParam 1 means busy and shows lime; any other value, including 0, shows dark
                    // gray.
                    lampWpLoad.BackColor = ((int)m.WParam == 1) ? Color.Lime : Color.DarkGray;
                    break;

                case WM_WP_PROC:
                    lampWpProc.BackColor = ((int)m.WParam == 1) ? Color.Lime : Color.DarkGray;
                    break;

                case WM_WP_UNLOAD:
                    lampWpUnload.BackColor = ((int)m.WParam == 1) ? Color.Lime : Color.DarkGray;
                    break;

                case WM_WP_END:
                    // The unload WP has ended after the end reservation; the other WPs are stopped
                    // too, so WP can be started again.
                    put_txtLog("---- WP 終了 (終了予約)");
                    // stop_WP runs here, on the UI thread, when the unload WP reports its end, and
                    // the Start/Stop pair is reset.
                    class_wp_ope.stop_WP(this, eng_class);
                    btnWpStart.Enabled = true;
                    btnWpStop.Enabled = false;
                    break;

                case formDgv.WM_DGV_CLOSED:
                    // The report grid has closed.
                    f_dgv = null;
                    // The grid may close while the engine is stopped, so the button comes back
                    // only when the engine is running.
                    btnRpDgv.Enabled = eng_active;
                    break;
            }
            // base.WndProc runs for every message, including the private ones, so default handling
            // is never skipped.
            base.WndProc(ref m);
        }

        // ---- test forms ----------------------------

        /// <summary>
        /// Sets the look every window opened from here shares: the program icon and a place right
        /// of the main window.
        /// </summary>
        public void set_form_prop(Form f)
        {
            f.Icon = this.Icon;
            f.StartPosition = FormStartPosition.Manual;
            f.Top = 0;
            // The left edge equals the main window's right edge. Since this.Left is 0 after Load,
            // this is the same spot formLog is given there.
            f.Left = this.Left + this.Width;
        }

        /// <summary>
        /// The form is owned by this window (it reads this.Owner in Load) and takes its
        /// class_form_info slot. Its FormClosing enables the button again.
        /// </summary>
        private void show_form(Button btn, int fx, Form f)
        {
            // Because the button is disabled first, at most one instance of each test form is open
            // at a time.
            btn.Enabled = false;
            class_form_info.set_form_info(fx, f);
            f.Show(this);
        }

        private void btnEc_Click(object sender, EventArgs e)
        {
            // Each test-form button passes itself, its class_form_info slot and a new form
            // instance, and the handlers below follow the same pattern.
            show_form(btnEc, class_form_info.FX_EC, new formEC());
        }

        private void btnSv_Click(object sender, EventArgs e)
        {
            show_form(btnSv, class_form_info.FX_SV, new formSV());
        }

        private void btnDv_Click(object sender, EventArgs e)
        {
            show_form(btnDv, class_form_info.FX_DV, new formDV());
        }

        private void btnV_Click(object sender, EventArgs e)
        {
            show_form(btnV, class_form_info.FX_V, new formV());
        }

        private void btnCE_Click(object sender, EventArgs e)
        {
            show_form(btnCE, class_form_info.FX_CE, new formCE());
        }

        private void btnAl_Click(object sender, EventArgs e)
        {
            show_form(btnAl, class_form_info.FX_AL, new formAL());
        }

        private void btnLimit_Click(object sender, EventArgs e)
        {
            show_form(btnLimit, class_form_info.FX_LIMIT, new formLIMIT());
        }

        private void btnCar_Click(object sender, EventArgs e)
        {
            show_form(btnCar, class_form_info.FX_CAR, new formCAR());
        }

        private void btnSubst_Click(object sender, EventArgs e)
        {
            show_form(btnSubst, class_form_info.FX_SUBST, new formSUBST());
        }

        private void btnPrj_Click(object sender, EventArgs e)
        {
            show_form(btnPrj, class_form_info.FX_PRJ, new formPRJ());
        }

        private void btnRcp_Click(object sender, EventArgs e)
        {
            show_form(btnRcp, class_form_info.FX_RCP, new formRCP());
        }

        private void btnFpp_Click(object sender, EventArgs e)
        {
            show_form(btnFpp, class_form_info.FX_FPP, new formFPP());
        }

        /// <summary>
        /// formDebug is made once; closing it only hides it (formDebug.close_enable) so its trace
        /// log stays open, and the next click shows the same window.
        /// </summary>
        private void btnDebug_Click(object sender, EventArgs e)
        {
            if(f_debug == null)
            {
                f_debug = new formDebug();
                class_form_info.set_form_info(class_form_info.FX_CLASS_DBG, f_debug);
            }
            btnDebug.Enabled = false;
            // After the first Show(this) the form is already owned by this window, so later clicks
            // show it with plain Show.
            if(f_debug.Owner == this) f_debug.Show();
            else                      f_debug.Show(this);
        }

        private void btnAckSet_Click(object sender, EventArgs e)
        {
            // Same one-instance pattern as the test-form buttons.
            show_form(btnAckSet, class_form_info.FX_ACK, new formAckSet());
        }

        /// <summary>
        /// Report grid (formDgv XDGV_RP). It tells this window with WM_DGV_CLOSED when it closes.
        /// </summary>
        private void btnRpDgv_Click(object sender, EventArgs e)
        {
            // A new grid is made on each click. The button stays off until WndProc receives
            // WM_DGV_CLOSED, so only one grid is open at a time.
            f_dgv = new formDgv();
            f_dgv.f_caller = this;
            f_dgv.set_XDGV(formDgv.XDGV_RP);
            btnRpDgv.Enabled = false;
            f_dgv.Show();
        }

        private void btnBackup_Click(object sender, EventArgs e)
        {
            // Both the index and the item text are passed on; index 0 is "all", and the other
            // indexes each name one kind.
            class_ExamineBackupFile.ExamineBackupFile(this, cbBackup.SelectedIndex, cbBackup.Text);
        }

        private void btnWpStart_Click(object sender, EventArgs e)
        {
            // Start is disabled before start_WP and Stop is enabled after it. WM_WP_END or the
            // Stop button restores the pair.
            btnWpStart.Enabled = false;
            class_wp_ope.start_WP(this, eng_class);
            btnWpStop.Enabled = true;
            OutLog("---- WP 開始");
        }

        private void btnWpStop_Click(object sender, EventArgs e)
        {
            // Stop is disabled before stop_WP is called, and the lamps are reset here rather than
            // by WP messages.
            btnWpStop.Enabled = false;
            class_wp_ope.stop_WP(this, eng_class);
            lampWpLoad.BackColor = Color.DarkGray;
            lampWpProc.BackColor = Color.DarkGray;
            lampWpUnload.BackColor = Color.DarkGray;
            btnWpStart.Enabled = true;
            OutLog("---- WP 停止");
        }

        /// <summary>
        /// Logs the host name and every address found, then starts logmon2.exe with the first
        /// address as its argument. It is started only when an address exists and no process named
        /// logmon2 is running, so repeated clicks do not start a second one.
        /// </summary>
        private void ｂｔｎLogMon2_Click(object sender, EventArgs e)
        {
            // Host Name及びIP Addressを取得
            class_Network Network = new class_Network();

            OutLog(" My Host Name = " + Network.host_name);
            OutLog(" IP count     = " + Network.ip_count.ToString());

            for (int x = 0; x < Network.ip_count; x++)
                OutLog("    ip = " + Network.ip_list[x]);

            if (Network.ip_count > 0)
            {
                // logmon2.exe起動済みチェック
                if (System.Diagnostics.Process.GetProcessesByName(
                    System.IO.Path.GetFileNameWithoutExtension(
                    System.IO.Path.GetFileName(LogMonEXE))).Length == 0)
                {
                    // logmon起動
                    System.Diagnostics.Process.Start(LogMonEXE, Network.ip_list[0]);
                    OutLog(" ! logmon2.exeを起動しました。");
                }
                else
                {
                    OutLog(" ! logmon2.exe は既に動作中です。");
                }
            }
            else
            {
                OutLog(" ! LogMon2.exeを起動できませんでした。");
            }
        }

        /// <summary>
        /// Only records the wanted states. It is static so callbacks, which have no instance, can
        /// call it. btnEnableControl applies the states to the buttons.
        /// </summary>
        private static void set_btnEnableState(bool fe, bool fc, bool fd)
        {
            state_btnEnable = fe;
            state_btnCancel = fc;
            state_btnDisable = fd;
        }

        /// <summary>
        /// Must run on the UI thread; the monitor tick and formMain_Load call it.
        /// </summary>
        private void btnEnableControl()
        {
            btnEnable.Enabled = state_btnEnable;
            btnCancelEnable.Enabled = state_btnCancel;
            btnDisable.Enabled = state_btnDisable;
        }

        private void btnEnable_Click(object sender, EventArgs e)
        {
            // Requests enable again with the same callback and user parameter 111 as start_engine.
            // While the request is pending, Cancel and Disable are offered.
            eng_class.enable(cback_enable, 111);
            set_btnEnableState(false, true, true);
        }

        private void btnCancelEnable_Click(object sender, EventArgs e)
        {
            // After cancel only Enable is offered again.
            eng_class.cancel();
            set_btnEnableState(true, false, false);
        }

        private void btnDisable_Click(object sender, EventArgs e)
        {
            // 100 and user parameter 0 are passed as given. Only an EC_OK result changes the state
            // at once: Enable is offered and the lamp goes dark. Any other result is only logged
            // and the buttons stay as they were. callback_disable sets the same state again when
            // the disable completes.
            int ei = eng_class.disable(100, cback_disable, 0);
            OutLog(" disable() ei=" + ei.ToString() + "\n");
            if(ei == DshEngClass.DshEngine.EC_OK)
            {
                set_btnEnableState(true, false, false);
                lampComm.BackColor = Color.DarkGray;
            }
        }

        /// <summary>
        /// Unlike the other callbacks, this one logs through fm.OutLog, which still reaches the log
        /// via WM_log. Only EC_COMPLETE changes the button flags.
        /// </summary>
        private static int callback_disable(int end_status, uint upara)
        {
            fm.OutLog("  ! disable callback() end_status = " + end_status.ToString() + "\n");

            if (end_status == DshEngClass.DshEngine.EC_COMPLETE)
            {
                set_btnEnableState(true, false, false);
            }
            return DshEngClass.DshEngine.EC_OK;
        }

        private void btnS1F1Option_Click(object sender, EventArgs e)
        {
            // Always passes 1; this file never passes any other value.
            EngSetS1F1_OPTION(1);
        }

        /// <summary>
        /// Logs the selected variable's value, waits T_DELAY (1 s) on the UI thread, calls refresh,
        /// and logs the value again, so any change refresh brings shows as a before/after pair. An
        /// index outside X_EC..X_V does nothing.
        /// </summary>
        private void btnRefresh_Click(object sender, EventArgs e)
        {
            string v = "";
            int n = cbV.SelectedIndex;
            uint id = 0;

            int index = cbVSel.SelectedIndex;
            string name = get_vid_name(index, n, out id);

            switch (index)
            {
                // The EC, SV, DV and V branches are the same apart from the class used.
                case X_EC:
                    DshEngClass.DshEC ec = new DshEngClass.DshEC(id);
                    v = DshEngClass.DshLib.ptr_to_string(ec.value, ec.format);        // 変数値取得
                    fm.OutLog("value now   = " + v);
                    Thread.Sleep(T_DELAY);
                    ec.refresh();
                    v = DshEngClass.DshLib.ptr_to_string(ec.value, ec.format);
                    fm.OutLog("value after = " + v);
                    ec.Dispose();
                    break;

                case X_SV:
                    DshEngClass.DshSV sv = new DshEngClass.DshSV(id);
                    v = DshEngClass.DshLib.ptr_to_string(sv.value, sv.format);        // 変数値取得
                    fm.OutLog("value now   = " + v);
                    Thread.Sleep(T_DELAY);
                    sv.refresh();
                    v = DshEngClass.DshLib.ptr_to_string(sv.value, sv.format);
                    fm.OutLog("value after = " + v);
                    sv.Dispose();
                    break;

                case X_DV:
                    DshEngClass.DshDV dv = new DshEngClass.DshDV(id);
                    v = DshEngClass.DshLib.ptr_to_string(dv.value, dv.format);        // 変数値取得
                    fm.OutLog("value now   = " + v);
                    Thread.Sleep(T_DELAY);
                    dv.refresh();
                    v = DshEngClass.DshLib.ptr_to_string(dv.value, dv.format);
                    fm.OutLog("value after = " + v);
                    dv.Dispose();
                    break;

                case X_V:
                    DshEngClass.DshV vv = new DshEngClass.DshV(id);
                    v = DshEngClass.DshLib.ptr_to_string(vv.value, vv.format);        // 変数値取得
                    fm.OutLog("value now   = " + v);
                    Thread.Sleep(T_DELAY);
                    vv.refresh();
                    v = DshEngClass.DshLib.ptr_to_string(vv.value, vv.format);
                    fm.OutLog("value after = " + v);
                    vv.Dispose();
                    break;
            }
        }

        /// <summary>
        /// Reads the value into a 1024-byte unmanaged buffer through get_value(IntPtr) instead of
        /// the value property, then prints it with disp_ptr_value. A negative ei prints nothing.
        /// </summary>
        private void btnGetIntPtr_Click(object sender, EventArgs e)
        {
            int n = cbV.SelectedIndex;
            uint id = 0;

            int index = cbVSel.SelectedIndex;
            string name = get_vid_name(index, n, out id);

            int ei = 0;
            IntPtr ptr = Marshal.AllocCoTaskMem(1024);      // max is 1024 bytes
            switch(index)
            {
                case X_EC:
                    DshEngClass.DshEC ec = new DshEngClass.DshEC(id);
                    ei = ec.get_value(ptr);        // 変数値取得
                    if(ei >= 0) disp_ptr_value(ec.format, ptr, "EC value");
                    ec.Dispose();
                    break;

                case X_SV:
                    DshEngClass.DshSV sv = new DshEngClass.DshSV(id);
                    ei = sv.get_value(ptr);        // 変数値取得
                    if(ei >= 0) disp_ptr_value(sv.format, ptr, "SV value");
                    sv.Dispose();
                    break;

                case X_DV:
                    DshEngClass.DshDV dv = new DshEngClass.DshDV(id);
                    ei = dv.get_value(ptr);        // 変数値取得
                    if(ei >= 0) disp_ptr_value(dv.format, ptr, "DV value");
                    dv.Dispose();
                    break;

                case X_V:
                    DshEngClass.DshV vv = new DshEngClass.DshV(id);
                    ei = vv.get_value(ptr);        // 変数値取得
                    if(ei >= 0) disp_ptr_value(vv.format, ptr, "V  value");
                    vv.Dispose();
                    break;
            }
            // The buffer is freed after the switch on every path, including when get_value failed
            // or the index matched no case.
            Marshal.FreeCoTaskMem(ptr);
        }

        /// <summary>
        /// Values in format A are read straight from the buffer as an ANSI string; every other
        /// format goes through ptr_to_string with its format code.
        /// </summary>
        private void disp_ptr_value(int format, IntPtr ptr, string title)
        {
            string v = "";
            switch(format)
            {
                case DshEngClass.DV.A:
                    v = Marshal.PtrToStringAnsi(ptr);
                    break;

                default:
                    v = DshEngClass.DshLib.ptr_to_string(ptr, format);
                    break;
            }
            fm.OutLog(title + " = " + v);
        }

        /// <summary>
        /// For the selected variable, this picks the typed get_value overload that matches its
        /// format, logs the value, waits T_DELAY on the UI thread and logs a second read. Only the
        /// first read's ei decides whether anything is logged. A format with no case falls to
        /// default and logs nothing.
        /// </summary>
        private void btnGetVal_Click(object sender, EventArgs e)
        {
            string v = "";
            // There is one local per format, each passed as the out argument of the matching
            // overload.
            byte        U1 = 0;
            sbyte       I1 = 0;
            ushort      U2 = 0;
            short       I2 = 0;
            uint        U4 = 0;
            int         I4 = 0;
            ulong       U8 = 0;
            long        I8 = 0;
            float       F4 = 0f;
            double      F8 = 0d;
            bool        B = false;

            int n = cbV.SelectedIndex;
            uint id = 0;

            int index = cbVSel.SelectedIndex;
            string name = get_vid_name(index, n, out id);

            int ei = 0;
            switch(index)
            {
                case X_EC:
                    DshEngClass.DshEC ec = new DshEngClass.DshEC(id);
                    switch(ec.format)
                    {
                         case DshEngClass.DV.A:     // A
                            ei = ec.get_value(out v);        // 更新定義のない変数は最新値は取得できない。
                            if(ei >= 0)
                            {
                                fm.OutLog("value now    = " + v);
                                Thread.Sleep(T_DELAY);
                                ec.get_value(out v);
                                fm.OutLog("value after  = " + v);
                            }
                            break;

                        case DshEngClass.DV.BO:     // bool
                             ei = ec.get_value(out B);
                            if(ei >= 0)
                            {
                                fm.OutLog("value now    = " + B.ToString());
                                Thread.Sleep(T_DELAY);
                              ec.get_value(out B);
                                fm.OutLog("value after  = " + B.ToString());
                            }
                            break;

                        case DshEngClass.DV.I1:     // I1
                             ei = ec.get_value(out I1);
                            if(ei >= 0)
                            {
                                fm.OutLog("value now    = " + I1.ToString());
                                Thread.Sleep(T_DELAY);
                              ec.get_value(out I1);
                                fm.OutLog("value after  = " + I1.ToString());
                            }
                            break;

                        case DshEngClass.DV.I2:     // I2
                             ei = ec.get_value(out I2);
                            if(ei >= 0)
                            {
                                fm.OutLog("value now    = " + I2.ToString());
                                Thread.Sleep(T_DELAY);
                              ec.get_value(out I2);
                                fm.OutLog("value after  = " + I2.ToString());
                            }
                            break;

                        // Format 0 is read with the I4 overload here and in the SV and DV
                        // branches; in the V branch, 0 goes to U4 instead.
                        case 0:
                        case DshEngClass.DV.I4:     // I4
                             ei = ec.get_value(out I4);
                            if(ei >= 0)
                            {
                                fm.OutLog("value now    = " + I4.ToString());
                                Thread.Sleep(T_DELAY);
                              ec.get_value(out I4);
                                fm.OutLog("value after  = " + I4.ToString());
                            }
                            break;

                        case DshEngClass.DV.I8:     // I8
                             ei = ec.get_value(out I8);
                            if(ei >= 0)
                            {
                                fm.OutLog("value now    = " + I8.ToString());
                                Thread.Sleep(T_DELAY);
                              ec.get_value(out I8);
                                fm.OutLog("value after  = " + I8.ToString());
                            }
                            break;

                        // Format 8 shares the U1 branch in all four kinds.
                        case 8:
                        case DshEngClass.DV.U1:     // U1
                             ei = ec.get_value(out U1);
                            if(ei >= 0)
                            {
                                fm.OutLog("value now    = " + U1.ToString());
                                Thread.Sleep(T_DELAY);
                              ec.get_value(out U1);
                                fm.OutLog("value after  = " + U1.ToString());
                            }
                            break;

                        case DshEngClass.DV.U2:     // U2
                             ei = ec.get_value(out U2);
                            if(ei >= 0)
                            {
                                fm.OutLog("value now    = " + U2.ToString());
                                Thread.Sleep(T_DELAY);
                              ec.get_value(out U2);
                                fm.OutLog("value after  = " + U2.ToString());
                            }
                            break;

                        case DshEngClass.DV.U4:     // U4
                             ei = ec.get_value(out U4);
                            if(ei >= 0)
                            {
                                fm.OutLog("value now    = " + U4.ToString());
                                Thread.Sleep(T_DELAY);
                              ec.get_value(out U4);
                                fm.OutLog("value after  = " + U4.ToString());
                            }
                            break;
                        case DshEngClass.DV.U8:     // U8
                             ei = ec.get_value(out U8);
                            if(ei >= 0)
                            {
                                fm.OutLog("value now    = " + U8.ToString());
                                Thread.Sleep(T_DELAY);
                              ec.get_value(out U8);
                                fm.OutLog("value after  = " + U8.ToString());
                            }
                            break;

                        case DshEngClass.DV.F4:         //F4
                            ei = ec.get_value(out F4);
                            if (ei >= 0)
                            {
                                fm.OutLog("value now    = " + F4.ToString());
                                Thread.Sleep(T_DELAY);
                                ec.get_value(out F4);
                                fm.OutLog("value after  = " + F4.ToString());
                            }
                            break;

                        case DshEngClass.DV.F8:         //F8
                            ei = ec.get_value(out F8);
                            if (ei >= 0)
                            {
                                fm.OutLog("value now    = " + F8.ToString());
                                Thread.Sleep(T_DELAY);
                                ec.get_value(out F8);
                                fm.OutLog("value after  = " + F8.ToString());
                            }
                            break;
                        default:
                            break;
                    }
                    // Dispose runs for every format, including the default case.
                    ec.Dispose();
                    break;

                case X_SV:
                    DshEngClass.DshSV sv = new DshEngClass.DshSV(id);
                    switch(sv.format)
                    {
                        case DshEngClass.DV.A:     // A
                           ei = sv.get_value(out v);        // 変数値取得
                            if(ei >= 0)
                            {
                                fm.OutLog("value now    = " + v);
                                Thread.Sleep(T_DELAY);
                                sv.get_value(out v);
                                fm.OutLog("value after  = " + v);
                                // Only the SV A branch logs a third line: the value property's
                                // pointer read as an ANSI string, so both ways of getting the
                                // value can be compared.
                                v = Marshal.PtrToStringAnsi(sv.value);        // 変数値取得（アドレス指定）
                                fm.OutLog("value prop   = " + v);
                            }
                            break;

                        case DshEngClass.DV.BO:     // bool
                             ei = sv.get_value(out B);
                            if(ei >= 0)
                            {
                                fm.OutLog("value now    = " + B.ToString());
                                Thread.Sleep(T_DELAY);
                                sv.get_value(out B);
                                fm.OutLog("value after  = " + B.ToString());
                            }
                            break;

                        case DshEngClass.DV.I1:     // I1
                             ei = sv.get_value(out I1);
                            if(ei >= 0)
                            {
                                fm.OutLog("value now    = " + I1.ToString());
                                Thread.Sleep(T_DELAY);
                                sv.get_value(out I1);
                                fm.OutLog("value after  = " + I1.ToString());
                            }
                            break;

                        case DshEngClass.DV.I2:     // I2
                             ei = sv.get_value(out I2);
                            if(ei >= 0)
                            {
                                fm.OutLog("value now    = " + I2.ToString());
                                Thread.Sleep(T_DELAY);
                                sv.get_value(out I2);
                                fm.OutLog("value after  = " + I2.ToString());
                            }
                            break;

                        case 0:
                        case DshEngClass.DV.I4:     // I4
                             ei = sv.get_value(out I4);
                            if(ei >= 0)
                            {
                                fm.OutLog("value now    = " + I4.ToString());
                                Thread.Sleep(T_DELAY);
                                sv.get_value(out I4);
                                fm.OutLog("value after  = " + I4.ToString());
                            }
                            break;

                        case DshEngClass.DV.I8:     // I8
                             ei = sv.get_value(out I8);
                            if(ei >= 0)
                            {
                                fm.OutLog("value now    = " + I8.ToString());
                                Thread.Sleep(T_DELAY);
                                sv.get_value(out I8);
                                fm.OutLog("value after  = " + I8.ToString());
                            }
                            break;

                        case 8:
                        case DshEngClass.DV.U1:     // U1
                             ei = sv.get_value(out U1);
                            if(ei >= 0)
                            {
                                fm.OutLog("value now    = " + U1.ToString());
                                Thread.Sleep(T_DELAY);
                                sv.get_value(out U1);
                                fm.OutLog("value after  = " + U1.ToString());
                            }
                            break;

                        case DshEngClass.DV.U2:     // U2
                             ei = sv.get_value(out U2);
                            if(ei >= 0)
                            {
                                fm.OutLog("value now    = " + U2.ToString());
                                Thread.Sleep(T_DELAY);
                                sv.get_value(out U2);
                                fm.OutLog("value after  = " + U2.ToString());
                            }
                            break;

                        case DshEngClass.DV.U4:     // U4
                             ei = sv.get_value(out U4);
                            if(ei >= 0)
                            {
                                fm.OutLog("value now    = " + U4.ToString());
                                Thread.Sleep(T_DELAY);
                                sv.get_value(out U4);
                                fm.OutLog("value after  = " + U4.ToString());
                            }
                            break;

                        case DshEngClass.DV.U8:     // U8
                             ei = sv.get_value(out U8);
                            if(ei >= 0)
                            {
                                fm.OutLog("value now    = " + U8.ToString());
                                Thread.Sleep(T_DELAY);
                                sv.get_value(out U8);
                                fm.OutLog("value after  = " + U8.ToString());
                            }
                            break;

                        case DshEngClass.DV.F4:         //F4
                            ei = sv.get_value(out F4);
                            if (ei >= 0)
                            {
                                fm.OutLog("value now    = " + F4.ToString());
                                Thread.Sleep(T_DELAY);
                                sv.get_value(out F4);
                                fm.OutLog("value after  = " + F4.ToString());
                            }
                            break;

                        case DshEngClass.DV.F8:         //F8
                            ei = sv.get_value(out F8);
                            if (ei >= 0)
                            {
                                fm.OutLog("value now    = " + F8.ToString());
                                Thread.Sleep(T_DELAY);
                                sv.get_value(out F8);
                                fm.OutLog("value after  = " + F8.ToString());
                            }
                            break;
                        default:
                            break;
                    }
                    sv.Dispose();
                    break;

                case X_DV:
                    DshEngClass.DshDV dv = new DshEngClass.DshDV(id);
                    switch(dv.format)
                    {
                        case DshEngClass.DV.A:     // A
                            ei = dv.get_value(out v);        // 変数値取得
                            if(ei >= 0)
                            {
                                fm.OutLog("value now    = " + v);
                                Thread.Sleep(T_DELAY);
                                dv.get_value(out v);
                                fm.OutLog("value after  = " + v);
                            }
                            break;

                        case DshEngClass.DV.BO:     // bool
                             ei = dv.get_value(out B);
                            if(ei >= 0)
                            {
                                fm.OutLog("value now    = " + B.ToString());
                                Thread.Sleep(T_DELAY);
                                dv.get_value(out B);
                                fm.OutLog("value after  = " + B.ToString());
                            }
                            break;

                        case DshEngClass.DV.I1:     // I1
                             ei = dv.get_value(out I1);
                            if(ei >= 0)
                            {
                                fm.OutLog("value now    = " + I1.ToString());
                                Thread.Sleep(T_DELAY);
                                dv.get_value(out I1);
                                fm.OutLog("value after  = " + I1.ToString());
                            }
                            break;

                        case DshEngClass.DV.I2:     // I2
                             ei = dv.get_value(out I2);
                            if(ei >= 0)
                            {
                                fm.OutLog("value now    = " + I2.ToString());
                                Thread.Sleep(T_DELAY);
                                dv.get_value(out I2);
                                fm.OutLog("value after  = " + I2.ToString());
                            }
                            break;

                        case 0:
                        case DshEngClass.DV.I4:     // I4
                             ei = dv.get_value(out I4);
                            if(ei >= 0)
                            {
                                fm.OutLog("value now    = " + I4.ToString());
                                Thread.Sleep(T_DELAY);
                                dv.get_value(out I4);
                                fm.OutLog("value after  = " + I4.ToString());
                            }
                            break;

                        case DshEngClass.DV.I8:     // I8
                             ei = dv.get_value(out I8);
                            if(ei >= 0)
                            {
                                fm.OutLog("value now    = " + I8.ToString());
                                Thread.Sleep(T_DELAY);
                                dv.get_value(out I8);
                                fm.OutLog("value after  = " + I8.ToString());
                            }
                            break;

                        case 8:
                        case DshEngClass.DV.U1:     // U1
                             ei = dv.get_value(out U1);
                            if(ei >= 0)
                            {
                                fm.OutLog("value now    = " + U1.ToString());
                                Thread.Sleep(T_DELAY);
                                dv.get_value(out U1);
                                fm.OutLog("value after  = " + U1.ToString());
                            }
                            break;

                        case DshEngClass.DV.U2:     // U2
                             ei = dv.get_value(out U2);
                            if(ei >= 0)
                            {
                                fm.OutLog("value now    = " + U2.ToString());
                                Thread.Sleep(T_DELAY);
                                dv.get_value(out U2);
                                fm.OutLog("value after  = " + U2.ToString());
                            }
                            break;

                        case DshEngClass.DV.U4:     // U4
                             ei = dv.get_value(out U4);
                            if(ei >= 0)
                            {
                                fm.OutLog("value now    = " + U4.ToString());
                                Thread.Sleep(T_DELAY);
                                dv.get_value(out U4);
                                fm.OutLog("value after  = " + U4.ToString());
                            }
                            break;

                        case DshEngClass.DV.U8:     // U8
                             ei = dv.get_value(out U8);
                            if(ei >= 0)
                            {
                                fm.OutLog("value now    = " + U8.ToString());
                                Thread.Sleep(T_DELAY);
                                dv.get_value(out U8);
                                fm.OutLog("value after  = " + U8.ToString());
                            }
                            break;

                        case DshEngClass.DV.F4:         //F4
                            ei = dv.get_value(out F4);
                            if (ei >= 0)
                            {
                                fm.OutLog("value now    = " + F4.ToString());
                                Thread.Sleep(T_DELAY);
                                dv.get_value(out F4);
                                fm.OutLog("value after  = " + F4.ToString());
                            }
                            break;

                        case DshEngClass.DV.F8:         //F8
                            ei = dv.get_value(out F8);
                            if (ei >= 0)
                            {
                                fm.OutLog("value now    = " + F8.ToString());
                                Thread.Sleep(T_DELAY);
                                dv.get_value(out F8);
                                fm.OutLog("value after  = " + F8.ToString());
                            }
                            break;
                        default:
                            break;
                    }
                    dv.Dispose();
                    break;

                case X_V:
                    DshEngClass.DshV vv = new DshEngClass.DshV(id);
                    switch(vv.format)
                    {
                        case DshEngClass.DV.A:     // A
                            ei = vv.get_value(out v);        // 変数値取得
                            if(ei >= 0)
                            {
                                fm.OutLog("value now    = " + v);
                                Thread.Sleep(T_DELAY);
                                vv.get_value(out v);
                                fm.OutLog("value after  = " + v);
                            }
                            break;

                        case DshEngClass.DV.BO:     // bool
                             ei = vv.get_value(out B);
                            if(ei >= 0)
                            {
                                fm.OutLog("value now    = " + B.ToString());
                                Thread.Sleep(T_DELAY);
                                vv.get_value(out B);
                                fm.OutLog("value after  = " + B.ToString());
                            }
                            break;

                        case DshEngClass.DV.I1:     // I1
                             ei = vv.get_value(out I1);
                            if(ei >= 0)
                            {
                                fm.OutLog("value now    = " + I1.ToString());
                                Thread.Sleep(T_DELAY);
                                vv.get_value(out I1);
                                fm.OutLog("value after  = " + I1.ToString());
                            }
                            break;

                        case DshEngClass.DV.I2:     // I2
                             ei = vv.get_value(out I2);
                            if(ei >= 0)
                            {
                                fm.OutLog("value now    = " + I2.ToString());
                                Thread.Sleep(T_DELAY);
                                vv.get_value(out I2);
                                fm.OutLog("value after  = " + I2.ToString());
                            }
                            break;

                        case DshEngClass.DV.I4:     // I4
                             ei = vv.get_value(out I4);
                            if(ei >= 0)
                            {
                                fm.OutLog("value now    = " + I4.ToString());
                                Thread.Sleep(T_DELAY);
                                vv.get_value(out I4);
                                fm.OutLog("value after  = " + I4.ToString());
                            }
                            break;

                        case DshEngClass.DV.I8:     // I8
                             ei = vv.get_value(out I8);
                            if(ei >= 0)
                            {
                                fm.OutLog("value now    = " + I8.ToString());
                                Thread.Sleep(T_DELAY);
                                vv.get_value(out I8);
                                fm.OutLog("value after  = " + I8.ToString());
                            }
                            break;

                        case 8:
                        case DshEngClass.DV.U1:     // U1
                             ei = vv.get_value(out U1);
                            if(ei >= 0)
                            {
                                fm.OutLog("value now    = " + U1.ToString());
                                Thread.Sleep(T_DELAY);
                                vv.get_value(out U1);
                                fm.OutLog("value after  = " + U1.ToString());
                            }
                            break;

                        case DshEngClass.DV.U2:     // U2
                             ei = vv.get_value(out U2);
                            if(ei >= 0)
                            {
                                fm.OutLog("value now    = " + U2.ToString());
                                Thread.Sleep(T_DELAY);
                                vv.get_value(out U2);
                                fm.OutLog("value after  = " + U2.ToString());
                            }
                            break;

                        // Here format 0 takes the U4 path, unlike EC, SV and DV, where 0 is read
                        // as I4.
                        case 0:
                        case DshEngClass.DV.U4:     // U4
                             ei = vv.get_value(out U4);
                            if(ei >= 0)
                            {
                                fm.OutLog("value now    = " + U4.ToString());
                                Thread.Sleep(T_DELAY);
                                vv.get_value(out U4);
                                fm.OutLog("value after  = " + U4.ToString());
                            }
                            break;

                        case DshEngClass.DV.U8:     // U8
                             ei = vv.get_value(out U8);
                            if(ei >= 0)
                            {
                                fm.OutLog("value now    = " + U8.ToString());
                                Thread.Sleep(T_DELAY);
                                vv.get_value(out U8);
                                fm.OutLog("value after  = " + U8.ToString());
                            }
                            break;

                        case DshEngClass.DV.F4:         //F4
                            ei = vv.get_value(out F4);
                            if (ei >= 0)
                            {
                                fm.OutLog("value now    = " + F4.ToString());
                                Thread.Sleep(T_DELAY);
                                vv.get_value(out F4);
                                fm.OutLog("value after  = " + F4.ToString());
                            }
                            break;

                        case DshEngClass.DV.F8:         //F8
                            ei = vv.get_value(out F8);
                            if (ei >= 0)
                            {
                                fm.OutLog("value now    = " + F8.ToString());
                                Thread.Sleep(T_DELAY);
                                vv.get_value(out F8);
                                fm.OutLog("value after  = " + F8.ToString());
                            }
                            break;
                        default:
                            break;
                    }
                    vv.Dispose();
                    break;

            }
        }
    }
}
