/*
 * Provides a debug window that controls engine logging options and the per-class construct/dispose
 * tracing kept by DshDebug. It also shows and records trace text. On load, the form gives DshDebug
 * its window handle and the message number 3002, and WndProc receives that message. Each such
 * message is written with a timestamp to debug.log and, if chosen, to the on-screen log. Option
 * check boxes are read into static opt_ fields, pushed to the engine by set_option_data, and kept
 * as name/value line pairs in opt.txt. The per-class trace flags are kept in class_enable.txt.
 * Output to the text box goes through OutLog, which holds a lock and limits the number of
 * displayed lines.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;

using System.Runtime.InteropServices;   // unmanaged code
using System.IO;                        // file I/O

using DshEngClass;
using DshFormLib;

namespace PrinoRix
{
    /// <summary>
    /// Closing does not normally destroy this form: FormClosing cancels the close and only hides it
    /// until close_enable is set, so the same instance, its open log writer and its settings stay
    /// alive.
    /// </summary>
    public class formDebug : Form
    {
        private const int CLM_N = 22;                   // 整形のための項目幅
        private const int DIGIT_N = 7;                  // 整形のための数値桁数

        /// <summary>
        /// Read by formDebug_FormClosing. While false, a close request only hides the window. When
        /// true, the close goes ahead and debug.log is closed.
        /// </summary>
        public static bool close_enable = false;        // フォームのクローズを許可
        /// <summary>
        /// Relative path, so the file is created in the process's current working directory. It is
        /// opened in Load, written by WndProc and emptied by btnResetFile_Click.
        /// </summary>
        private const string log_file = "debug.log";    // log ファイル
        /// <summary>
        /// Holds the option name/value line pairs written by save_opt_data and parsed by
        /// load_opt_data.
        /// </summary>
        private const string opt_file = "opt.txt";      // opt[n] のファイル

        /// <summary>
        /// OutLog compares LogList's count with this limit after each append.
        /// </summary>
        private const int MAX_LOG_LINE = 3000;          // ﾛｸﾞ表示の最大行数
        private const int LOG_MARGINE = 500;            // 最大行数を超えたとき削除する行数

        /// <summary>
        /// Taken from formMain.fm in Load and used only to place this window just right of the main
        /// form.
        /// </summary>
        private formMain fm;

        // debug optin
        private static bool opt_mem_leak_ck_flag;       // DshEng4.dll メモリリークチェック

        /// <summary>
        /// Bit mask rather than a flag: bit 1 drives ckGemLibRecvQ and bit 2 drives ckGemLibSendQ.
        /// The value is passed unchanged to DshEngine.engine_debug_mode.
        /// </summary>
        private static int opt_eng_send_recv_log;       // [0] 1:DSH_DEBUG_RECV 2:DSH_DEBUG_SEND
        /// <summary>
        /// Sent to HSMS.D_SetDebugMode as 1 or 0.
        /// </summary>
        private static bool opt_dshdr2_socket_log;      // [1]Dshdr2 socket send/recv data log
        private static bool opt_class_logA;             // [2]Class logA
        /// <summary>
        /// Passed to DshDebug.enable_trace_log and shown by ckClassLogN.
        /// </summary>
        private static bool opt_master_trace_log;       // [3]Class trace logN
        /// <summary>
        /// Not sent to the engine. WndProc checks it to decide whether received trace text is also
        /// echoed into txtLog.
        /// </summary>
        private static bool opt_class_logD;             // [4]Class logD

        /// <summary>
        /// Writer for debug.log. It stays open for the form's lifetime and is flushed after each
        /// trace message. It is closed only on a real close or when the file is reset.
        /// </summary>
        private StreamWriter strm;
        /// <summary>
        /// Stays 0 until formDebug_Load finishes, so Resize events raised during layout or load
        /// leave txtLog alone.
        /// </summary>
        private int tag;
        /// <summary>
        /// Difference between form size and txtLog size, captured once in Load. Resize keeps these
        /// margins fixed.
        /// </summary>
        private int d_mh, d_mw;                         // txtLog size 補正値

        /// <summary>
        /// Lock shared by OutLog and LogClear, so a trim/rebuild and a clear cannot interleave on
        /// txtLog and LogList.
        /// </summary>
        private static object syncObject = new object();

        /// <summary>
        /// Not added to the form's controls. It serves as a line store that OutLog uses to rebuild
        /// txtLog after trimming. Because it is static, it is shared by every instance.
        /// </summary>
        public static ListBox LogList = new ListBox();
        private static int log_count = 0;

        // for save option
        const string ena_file = "class_enable.txt";     // class debug enable/disable のファイル
        /// <summary>
        /// Shared by save_enable_flag and save_opt_data. Each call creates a new writer on its own
        /// file and closes it before returning.
        /// </summary>
        static StreamWriter strmOptW = null;
        /// <summary>
        /// Shared by load_enable_flag and load_opt_data in the same open-read-close pattern.
        /// </summary>
        static StreamReader strmOptR = null;

        //---------------------------------------------------------------
        // construct
        //---------------------------------------------------------------
        public formDebug()
        {
            // Creates the controls and wires every event handler. Load, Resize and FormClosing all
            // depend on this wiring.
            InitializeComponent();
        }

        //---------------------------------------------------------------
        private void formDebug_Load(object sender, EventArgs e)
        {
            // formMain.fm must already be set before this form loads, because its position and
            // later its btnDebug are used.
            fm = formMain.fm;
            this.Top = 0;
            this.Left = fm.Left + fm.Width;

            // -----------------
            // Log を開く
            // -----------------
            DshEngClass.DshDebug.trace_form_handle = this.Handle;
            // The same number is matched in WndProc's switch. If either side changes, trace text
            // stops arriving in the log.
            DshEngClass.DshDebug.trace_WM = 3002;

            // Both branches create the file if it is missing. An existing file is appended to, so
            // earlier sessions' trace text is kept.
            if (!File.Exists(log_file) )
            {
                strm = new StreamWriter(log_file, false);
            }
            else
            {
                strm = new StreamWriter(log_file, true);
            }

            // Called before load_enable_flag, so the saved per-class flags are applied after
            // DshDebug's trace data is initialised.
            DshEngClass.DshDebug.init_DshDebug();       // クラストレース情報の初期化

            load_enable_flag();                         // low_enable_flag 情報の取得

            // Reading the options must come before set_option_data and disp_opt_data. Otherwise
            // the engine and check boxes would get the field defaults (0/false) instead of the
            // saved values.
            load_opt_data();                            // オプション情報の取得

            set_option_data();                          // オプション情報を反映する
            disp_opt_data();                            // 情報の表示

            // ---------------------
            // cklistbox の初期化
            // ---------------------
            cbDbgX.Items.Clear();

            // Fills indexes 0..145, so each combo index equals the class index used by
            // set_trace_flag and get_trace_count. The other loops use cbDbgX.Items.Count and
            // save/load use 146, so these must stay equal.
            for (int i =0; i< 146; i++)       // クラス名のセット
            {
                cbDbgX.Items.Add(DshEngClass.DshDebug.get_class_name(i));
            }
            cbDbgX.SelectedIndex = 0;
            // Index 1 is "Enabled" in the designer's item list, so the selector starts on Enabled.
            cbEnable.SelectedIndex = 1;

            //---------------------
            //  リザイズのため
            //---------------------
            d_mh = this.Height - txtLog.Height;
            // Captured after the designer layout is in place. For example, a form 700 high with a
            // 400-high txtLog gives d_mh = 300.
            d_mw = this.Width - txtLog.Width;

            this.FormBorderStyle = FormBorderStyle.Sizable;
            // From here on formDebug_Resize is allowed to resize txtLog.
            tag = 1;

            return;
        }

        //---------------------------------------------------------------
        private void formDebug_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Re-enables the main form's button that opens this window, since the window is about
            // to be hidden.
            formMain.fm.btnDebug.Enabled = true;
            // Both settings files are saved on every close, including the hide-only close.
            save_enable_flag();
            this.Visible = false;

            save_opt_data();

            // Cancelling keeps the form object alive and hidden. The else branch is the only path
            // apart from a file reset that closes the log writer.
            if (close_enable == false)          // visible のみ
            {
                e.Cancel = true;
            }
            else
            {
                strm.Close();
            }
        }

        //---------------------------------------------------------------
        private void btnClose_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        //---------------------------------------------------------------
        private void btnOK_Click(object sender, EventArgs e)
        {
            // Besides the hidden OK button, every option check box's Click runs this handler. Each
            // tick therefore reads all boxes, applies them to the engine and rewrites opt.txt at
            // once.
            input_opt_data();       // 入力情報を opt_ 変数に入力

            set_option_data();      // 入力情報の反映 (engine send/recv and socket logs too)

            // save_opt_data also calls disp_opt_data, so the boxes are redrawn from the fields
            // just stored.
            save_opt_data();        // ファイルに出力

            DshLib.BeepAccept();    // OKのﾋﾞｰﾌﾟ
            return;
        }

        //---------------------------------------------------------------
        // opt[0]～ [4] を DLLに出力
        //---------------------------------------------------------------
        public static void set_option_data()
        {
            // Static, so it can be called before or without this form. It uses only the static
            // opt_ fields.
            DshEngClass.DshEngine.engine_debug_mode = opt_eng_send_recv_log;
            // HSMS takes an int, so the bool is mapped to 1 or 0.
            DshEngClass.HSMS.D_SetDebugMode(opt_dshdr2_socket_log ? 1 : 0);  // true:1 false:0
            // opt_class_logD and opt_mem_leak_ck_flag are not passed here. Only the engine mask,
            // the socket log and the two DshDebug switches are pushed.
            DshEngClass.DshDebug.enable_log(opt_class_logA);
            DshEngClass.DshDebug.enable_trace_log(opt_master_trace_log);

            return;
        }
        //---------------------------------------------------------------
        private void get_opt_data()
        {
        }

        //---------------------------------------------------------------
        private void set_opt_data()
        {
            // Sends only the two DshDebug switches. The engine mask and the socket log are left
            // unchanged.
            DshEngClass.DshDebug.enable_log(opt_class_logA);
            DshEngClass.DshDebug.enable_trace_log(opt_master_trace_log);
            return;
        }

        //---------------------------------------------------------------
        // opt_ data を表示
        //---------------------------------------------------------------
        private void disp_opt_data()
        {
            // Each box is cleared first and then set, so a box always ends up matching its field
            // exactly.
            ckClassLog.Checked = false;
            if (opt_class_logA)
            {
                ckClassLog.Checked = true;
            }

            //---------------------------
            ckClassLogN.Checked = false;
            if (opt_master_trace_log)
            {
                ckClassLogN.Checked = true;
            }

            //---------------------------
            ckClassLogD.Checked = false;
            if (opt_class_logD)
            {
                ckClassLogD.Checked = true;
            }

            //---------------------------
            ckDshdr2Socket.Checked = false;
            if (opt_dshdr2_socket_log)
            {
                ckDshdr2Socket.Checked = true;
            }

            //---------------------------
            ckGemLibSendQ.Checked = false;
            // Bit 2 of the mask is the send-queue log, bit 1 the receive-queue log. A value of 3
            // ticks both boxes.
            if ((opt_eng_send_recv_log & 2) != 0)
            {
                ckGemLibSendQ.Checked = true;
            }

            //---------------------------
            ckGemLibRecvQ.Checked = false;
            if ((opt_eng_send_recv_log & 1) != 0)
            {
                ckGemLibRecvQ.Checked = true;
            }

            ckEngineMemLeakCheck.Checked = false;
            if (opt_mem_leak_ck_flag)
            {
                ckEngineMemLeakCheck.Checked = true;
            }

            return;
        }

        //---------------------------------------------------------------
        // form data を opt_ に入力
        //---------------------------------------------------------------
        private void input_opt_data()
        {
            // Each field is rebuilt from the form's check boxes. Nothing here reaches the engine
            // until set_option_data runs.
            opt_class_logA = false;
            if (ckClassLog.Checked)
            {
                opt_class_logA = true;
            }

            //---------------------------
            opt_master_trace_log = false;
            if (ckClassLogN.Checked)
            {
                opt_master_trace_log = true;
            }

            //---------------------------
            opt_class_logD = false;
            if (ckClassLogD.Checked)
            {
                opt_class_logD = true;
            }

            //---------------------------
            opt_dshdr2_socket_log = false;
            if (ckDshdr2Socket.Checked)
            {
                opt_dshdr2_socket_log = true;
            }

            //---------------------------
            opt_eng_send_recv_log &= (~2);
            if( ckGemLibSendQ.Checked )
            {
                opt_eng_send_recv_log |= 2;
            }

            // Same handling for bit 1, the receive-queue box.
            opt_eng_send_recv_log &= (~1);
            if( ckGemLibRecvQ.Checked)
            {
                opt_eng_send_recv_log |= 1;
            }

            //---------------------------
            opt_mem_leak_ck_flag = false;
            if (ckEngineMemLeakCheck.Checked)
            {
                opt_mem_leak_ck_flag = true;
            }

            return;
        }

        //---------------------------------------------------------------
        // ﾄﾚｰｽ表示消去
        //---------------------------------------------------------------
        private void btnErase_Click(object sender, EventArgs e)
        {
            LogClear();
            return;
        }
        //---------------------------------------------------------------
        private void OutLog(string str)
        {
            // Any caller goes through this lock with LogClear.
            Monitor.Enter(syncObject);
            try
            {
                // Lines are stored with their line break, so the rebuild loop below can append
                // them unchanged.
                str = str + "\r\n";
                txtLog.AppendText(str);

                log_count++;
                LogList.Items.Add(str);

                if (LogList.Items.Count > MAX_LOG_LINE)
                {
                    for (int i = 0; i < LOG_MARGINE; i++)
                    {
                        LogList.Items.RemoveAt(0);
                    }

                    txtLog.Clear();
                    // The text box is hidden while it is refilled line by line and shown again
                    // once the refill is done.
                    txtLog.Visible = false;
                    for (int i = 0; i < LogList.Items.Count; i++)
                    {
                        txtLog.AppendText(LogList.Items[i].ToString());
                    }
                    txtLog.Visible = true;
                }
            }
            finally
            {
                Monitor.Exit(syncObject);
            }
            return;
        }
        //---------------------------------------------------------------
        private void LogClear()
        {
            // Uses the same lock as OutLog, so a clear cannot happen in the middle of a rebuild.
            Monitor.Enter(syncObject);
            try
            {
                txtLog.Clear();
                // Also empties LogList. Otherwise the next trim would bring the cleared lines back
                // into txtLog.
                LogList.Items.Clear();
            }
            finally
            {
                Monitor.Exit(syncObject);
            }
            return;
        }
        //---------------------------------------------------------------
        // class trace の ON/OFF
        //---------------------------------------------------------------
        private void btnSet_Click(object sender, EventArgs e)
        {
            bool enabled = true;
            // Relies on cbEnable's item order: index 0 is "Disabled", and any other index,
            // including -1 when nothing is selected, means enabled.
            if (cbEnable.SelectedIndex == 0)
            {
                enabled = false;
            }
            DshEngClass.DshDebug.set_trace_flag(cbDbgX.SelectedIndex, enabled);
            OutLog(" set class " + cbDbgX.Text + " " + cbEnable.Text);

            // The echo shows cbEnable's current text, not a value read back from DshDebug.
            disp_class_debug(cbDbgX.SelectedIndex);

            // The flags file is rewritten after every single change, so the file always matches
            // the current trace flags.
            save_enable_flag();

            return;
        }
        //---------------------------------------------------------------
        // class debug enable/disable を表示
        //---------------------------------------------------------------
        private void disp_class_debug(int class_x)
        {
            // class_x must be a valid index into cbDbgX.Items. A SelectedIndex of -1 would make
            // this indexer throw.
            OutLog("  " + cbDbgX.Items[class_x].ToString() + " = " + cbEnable.Items[cbEnable.SelectedIndex].ToString());
        }
        //---------------------------------------------------------------
        // ALL CLASS の ON (全 class の constructor /destructor の trace)
        //---------------------------------------------------------------
        private void btnEnableAll_Click(object sender, EventArgs e)
        {
            // Works over every listed class index (0..145 as loaded), then saves so the change
            // survives a restart.
            for (int i = 0; i < cbDbgX.Items.Count; i++)
            {
                DshEngClass.DshDebug.set_trace_flag(i, true);
            }
            OutLog("all class trace enabled");
            OutLog("");
            save_enable_flag();
            return;
        }
        //---------------------------------------------------------------
        // ALL CLASS の OFF (全 class の constructor /destructor の trace を停止)
        //---------------------------------------------------------------
        private void btnDisableAll_Click(object sender, EventArgs e)
        {
            for (int i = 0; i < cbDbgX.Items.Count; i++)
            {
                DshEngClass.DshDebug.set_trace_flag(i, false);
            }
            OutLog("all class trace disabled");
            OutLog("");
            save_enable_flag();
            return;
        }
        //---------------------------------------------------------------
        // class 別の construct/ destuct count 表示
        //---------------------------------------------------------------
        private void btnCount_Click(object sender, EventArgs e)
        {
            int new_count = 0;
            int free_count = 0;
            int disp_count = 0;
            int class_x = cbDbgX.SelectedIndex;

            // A negative result means no counts are available for this index, and nothing else is
            // printed.
            int res_x = DshEngClass.DshDebug.get_trace_count(class_x, ref new_count, ref disp_count, ref free_count);
            if (res_x < 0)
            {
                OutLog("not available");
                return;
            }

            string str = cbDbgX.Items[class_x].ToString();
            // Names are padded to CLM_N (22) and counts to DIGIT_N (7) so the columns line up. A
            // count of 42 prints as five spaces then 42, after the fixed-width name.
            str = str.PadRight(CLM_N, ' ');

            OutLog("<個別表示>");
            OutLog(" " + str + " new=" + new_count.ToString().PadLeft(DIGIT_N) + "  dis=" + disp_count.ToString().PadLeft(DIGIT_N) + "  (fin=" + free_count.ToString().PadLeft(DIGIT_N) + ")" );

            return;
        }
        //---------------------------------------------------------------
        // all class の construct / destruct count の display
        //---------------------------------------------------------------
        private void btnAllCount_Click(object sender, EventArgs e)
        {
            string str;
            int new_count = 0;
            int free_count = 0;
            int disp_count = 0;

            OutLog("<全ｸﾗｽnew/dis/fin実績ｶｳﾝﾄ表示>");
            for (int class_x = 0; class_x < cbDbgX.Items.Count; class_x++)
            {
                // The three ref counters are reused across iterations and are printed only when
                // the call succeeds. Classes with a negative result are skipped without output.
                int res_x = DshEngClass.DshDebug.get_trace_count(class_x, ref new_count, ref disp_count, ref free_count);
                if (res_x >= 0)
                {
                    str = cbDbgX.Items[class_x].ToString();
                    str = str.PadRight(CLM_N, ' ');

                    OutLog(" " + str + " new=" + new_count.ToString().PadLeft(DIGIT_N) + "  dis=" + disp_count.ToString().PadLeft(DIGIT_N) + "  (fin=" + free_count.ToString().PadLeft(DIGIT_N) + ")");
                }
            }
            return;
        }

        //---------------------------------------------------------------
        // 使われているクラスのみのリスト（一時利用）
        //---------------------------------------------------------------
        private void btnUse_Click(object sender, EventArgs e)
        {
            OutLog("<new/dis/fin実績ｸﾗｽ表示>");

            string str;
            int new_count = 0;
            int free_count = 0;
            int disp_count = 0;
            int cnt = 0;

            for (int class_x = 0; class_x < cbDbgX.Items.Count; class_x++)
            {
                int res_x = DshEngClass.DshDebug.get_trace_count(class_x, ref new_count, ref disp_count, ref free_count);
                if (res_x >= 0)
                {
                    // Lists a class only when at least one of its new, dispose or free counts is
                    // non-zero. Classes whose three counts are all zero are left out.
                    if (!((new_count == 0) && (disp_count == 0) && (free_count == 0)))
                    {
                        cnt++;
                        str = cbDbgX.Items[class_x].ToString();
                        str = str.PadRight(CLM_N, ' ');

                        OutLog(" " + str + " new=" + new_count.ToString().PadLeft(DIGIT_N) + "  dis=" + disp_count.ToString().PadLeft(DIGIT_N) + "  (fin=" + free_count.ToString().PadLeft(DIGIT_N) + ")");
                    }
                }
            }
            // cnt counts only the printed classes, so "none" means no class had any non-zero
            // count.
            if (cnt == 0)
            {
                OutLog("    none");
            }
            else
            {
                OutLog("    total " + cnt.ToString());
            }

            return;
        }
        //---------------------------------------------------------------
        // 構築カウント・破棄カウント不一致のクラスを列挙
        //---------------------------------------------------------------
        private void btnNEQ_Click(object sender, EventArgs e)
        {
            OutLog("<new/disｶｳﾝﾄ不一致表示>");

            string str;
            int new_count = 0;
            int free_count = 0;
            int disp_count = 0;
            int cnt = 0;

            for (int class_x = 0; class_x < cbDbgX.Items.Count; class_x++)
            {
                int res_x = DshEngClass.DshDebug.get_trace_count(class_x, ref new_count, ref disp_count, ref free_count);
                if (res_x >= 0)
                {
                    // Compares only the new and dispose counts. The fin count is shown but does
                    // not decide whether a class is listed.
                    if (new_count != disp_count)
                    {
                        cnt++;
                        str = cbDbgX.Items[class_x].ToString();
                        str = str.PadRight(CLM_N, ' ');

                        OutLog(" " + str + " new=" + new_count.ToString().PadLeft(DIGIT_N) + "  dis=" + disp_count.ToString().PadLeft(DIGIT_N) + "  (fin=" + free_count.ToString().PadLeft(DIGIT_N) + ")");
                    }
                }
            }
            if (cnt == 0)
            {
                OutLog("    none");
            }
            else
            {
                OutLog("    total " + cnt.ToString());
            }
            return;
        }

        //---------------------------------------------------------------
        // ｶｳﾝﾀのｸﾘｱー
        //---------------------------------------------------------------
        private void btnClearAllCount_Click(object sender, EventArgs e)
        {
            OutLog("<全new/dis/finｶｳﾝﾄのﾘｾｯﾄ>");

            for (int class_x = 0; class_x < cbDbgX.Items.Count; class_x++)
            {
                // No per-class echo follows, only the heading line above.
                DshEngClass.DshDebug.reset_trace_count(class_x);
            }
            return;
        }

        //=====================================================================
        // static
        //=====================================================================
        // class trace file の save/load
        //=====================================================================
        // save option
        static public void save_enable_flag()
        {
            // File format: for each index 0..145, a line with the index, then a line with 1 or 0.
            // The file is rewritten whole each time.
            strmOptW = new StreamWriter(ena_file);

            // Runs for a fixed 146 indexes rather than cbDbgX's item count, so this static method
            // also works when the form has not loaded.
            for (int i = 0; i < 146; i++)
            {
                bool enabled = DshEngClass.DshDebug.get_trace_flag(i);
                int enabled_value;
                if (enabled)
                {
                    enabled_value = 1;
                }
                else
                {
                    enabled_value = 0;
                }

                // Lines end with a bare "\n". StreamReader.ReadLine in load_enable_flag accepts
                // this as a line end.
                strmOptW.Write(i.ToString() + "\n");
                strmOptW.Write(enabled_value.ToString() + "\n");
            }
            strmOptW.Close();
            return;
        }
        //---------------------------------------------------------------
        // class boolでー data の load
        //---------------------------------------------------------------
        static public void load_enable_flag()
        {
            // With no file, the current DshDebug flags are left as they are.
            if (System.IO.File.Exists(ena_file) == false)
            {
                return;
            }

            strmOptR = new StreamReader(ena_file);
            for (int i = 0; i < 146; i++)
            {
                string buf;
                int enabled_value;
                int class_x;

                // Reads index/value pairs until 146 pairs are read or a line is missing. A
                // truncated file applies the pairs read so far.
                buf = strmOptR.ReadLine();
                if (buf == null ) { break; }
                // The index comes from the file rather than the loop counter, so pairs may appear
                // in any order. A non-numeric line makes Convert.ToInt32 throw FormatException.
                class_x = Convert.ToInt32(buf);

                buf = strmOptR.ReadLine();
                if (buf == null) { break; }
                enabled_value = Convert.ToInt32(buf);

                bool enabled;
                // Only 0 disables; any other number enables the class.
                if (enabled_value == 0)
                {
                    enabled = false;
                }
                else
                {
                    enabled = true;
                }

                DshEngClass.DshDebug.set_trace_flag(class_x, enabled);
            }
            strmOptR.Close();
            return;
        }

        //---------------------------------------------------------------
        // opt_ data の save
        //---------------------------------------------------------------
        public void save_opt_data()
        {
            // The default StreamWriter constructor overwrites opt.txt, so each save replaces the
            // whole file.
            strmOptW = new StreamWriter(opt_file);

            //-
            strmOptW.Write("opt_eng_send_recv_log\n");
            strmOptW.Write(opt_eng_send_recv_log.ToString() + "\n");

            //-
            strmOptW.Write("opt_dshdr2_socket_log\n");
            // Bools are written with ToString, giving "True" or "False". get_bool_v reads this
            // form back.
            strmOptW.Write(opt_dshdr2_socket_log.ToString() + "\n");

            //-
            strmOptW.Write("opt_class_logA\n");
            strmOptW.Write(opt_class_logA.ToString() + "\n");

            //-
            strmOptW.Write("opt_master_trace_log\n");
            strmOptW.Write(opt_master_trace_log.ToString() + "\n");

            //-
            strmOptW.Write("opt_class_logD\n");
            strmOptW.Write(opt_class_logD.ToString() + "\n");

            //-
            strmOptW.Write("opt_mem_leak_ck_flag\n");
            strmOptW.Write(opt_mem_leak_ck_flag.ToString() + "\n");

            strmOptW.Close();

            disp_opt_data();

            return;
        }
        //---------------------------------------------------------------
        // opt_ data の load
        //---------------------------------------------------------------
        private void load_opt_data()
        {

            // When the file is missing, the opt_ fields keep their defaults (0 and false).
            if (System.IO.File.Exists(opt_file) == false)
            {
                return;
            }

            strmOptR = new StreamReader(opt_file);
            string buf;

            // Each pass reads a name line and then its value line. Names may come in any order,
            // and a repeated name takes its last value.
            while (true)
            {
                buf = strmOptR.ReadLine();
                if (buf == null) { break; }

                //------------
                if( buf == "opt_eng_send_recv_log" )
                {
                    buf = strmOptR.ReadLine();
                    if (buf == null) { break; }
                    opt_eng_send_recv_log = Convert.ToInt32(buf);
                }

                else if (buf == "opt_dshdr2_socket_log")
                {
                    buf = strmOptR.ReadLine();
                    if (buf == null) { break; }
                    opt_dshdr2_socket_log = get_bool_v(buf);
                }

                else if (buf == "opt_class_logA")
                {
                    buf = strmOptR.ReadLine();
                    if (buf == null) { break; }
                    opt_class_logA = get_bool_v(buf);
                }

                else if (buf == "opt_master_trace_log")
                {
                    buf = strmOptR.ReadLine();
                    if (buf == null) { break; }
                    opt_master_trace_log = get_bool_v(buf);
                }

                else if (buf == "opt_class_logD")
                {
                    buf = strmOptR.ReadLine();
                    if (buf == null) { break; }
                    opt_class_logD = get_bool_v(buf);
                }

                else if (buf == "opt_mem_leak_ck_flag")
                {
                    buf = strmOptR.ReadLine();
                    if (buf == null) { break; }
                    opt_mem_leak_ck_flag = get_bool_v(buf);
                }

                else
                {
                    // An unknown name ends parsing. Fields already read keep their new values, and
                    // the rest keep their previous ones.
                    OutLog("!! opt.txt file error");
                    break;
                }
            }
            strmOptR.Close();
            
            // Shows the loaded values in the check boxes. Load then calls disp_opt_data again.
            disp_opt_data();
            return;
        }
        //---------------------------------------------------------------
        // log記録
        //---------------------------------------------------------------
        private void log_opt_data()
        {
            OutLog("----- Debug Option ------------------");

            OutLog("  opt_eng_send_recv_log = " + opt_eng_send_recv_log.ToString());
            // Names only the exact values 0 through 3. Any other mask value prints just the
            // number.
            if (opt_eng_send_recv_log == 0)
            {
                OutLog("                          Normal");
            }
            else if (opt_eng_send_recv_log == 1)
            {
                OutLog("                          DSH_DEBUG_RECV");
            }

            if (opt_eng_send_recv_log == 2)
            {
                OutLog("                          DSH_DEBUG_SED");
            }

            if (opt_eng_send_recv_log == (1 + 2))
            {
                OutLog("                          DSH_DEBUG_RECV+DSH_DEBUG_SEND");
            }

            OutLog("  opt_dshdr2_socket_log = " + opt_dshdr2_socket_log.ToString());
            if (opt_dshdr2_socket_log)
            {
                OutLog("                          socket in/out data log");
            }

            OutLog("  opt_class_logA        = " + opt_class_logA.ToString());
            if (opt_class_logA)
            {
                OutLog("                          EngClass log");
            }

            OutLog("  opt_master_trace_log  = " + opt_master_trace_log.ToString());
            if (opt_master_trace_log)
            {
                OutLog("                          Class new/free log file");
            }

            OutLog("  opt_class_logD        = " + opt_class_logD.ToString());
            if (opt_class_logD)
            {
                OutLog("                          Class new/free log disp");
            }

            OutLog("  opt_mem_leak_ck_flag  = " + opt_mem_leak_ck_flag.ToString());
            if (opt_mem_leak_ck_flag)
            {
                OutLog("                          DSHEng4.dll mem-leak ck ON");
            }
            
            
            OutLog("");
            return;
        }
        //---------------------------------------------------------------
        private bool get_bool_v(string str)
        {
            // Only the exact text "False" reads as false. Anything else, such as "false", "0" or
            // an empty line, reads as true.
            if (str == "False")
            {
                return (false);
            }
            return (true);
        }
        //---------------------------------------------------------------
        [System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name = "FullTrust")]
        protected override void WndProc(ref Message m)
        {
            // Line end that marks a message as a bare line break.
            const string crlf = "\r\n";

            switch (m.Msg)
            {
                // Message number registered with DshDebug in Load. WParam is read as a pointer to
                // a NUL-terminated ANSI string.
                case 3002:  // string Copy
                    // Timestamp prefix such as "12:03:04.567 ", taken when the message is handled.
                    string tm = DateTime.Now.ToString("HH:mm:ss.fff") + " ";
                    string str1 = Marshal.PtrToStringAnsi(m.WParam);

                    // The screen echo is added before tm can be cleared below, so an on-screen
                    // bare line break still gets its timestamp.
                    if (opt_class_logD)
                    {
                        OutLog(tm + str1);
                    }

                    // A message that is only a line break is written to the file without a
                    // timestamp, so the file gets a plain line end.
                    if (str1 == "\n" || str1 == crlf)
                    {
                        tm = "";
                    }

                    strm.Write(tm + str1);
                    // Flushed after every message, so debug.log on disk is current even if the
                    // process ends suddenly.
                    strm.Flush();
                    break;

                default:
                    break;
            }

            // Every message, including 3002, still goes on to the default window procedure.
            base.WndProc(ref m);
        }

        //---------------------------------------------------------------
        private void btnResetFile_Click(object sender, EventArgs e)
        {
            // Nothing is touched unless the user confirms.
            bool res = DshFormLib.Dlg.DlgConfirm("ﾃﾞﾊﾞｯｸﾞﾛｸﾞﾌｧｲﾙのﾘｾｯﾄ確認", "リセットしてもよろしいですか ?");
            if (res == false)
            {
                return;
            }

            // The writer holds debug.log open, so it must be closed before File.Delete can remove
            // the file.
            strm.Close();

            File.Delete(log_file);
            // Recreates an empty debug.log. Later trace messages write to this new writer.
            strm = new StreamWriter(log_file);

        }

        //---------------------------------------------------------------
        private void formDebug_Resize(object sender, EventArgs e)
        {
            // Skips resize events that arrive before Load has captured d_mh and d_mw.
            if (tag == 0)
            {
                return;
            }

            // Keeps the form-to-log margins fixed. With d_mh = 300, a form height of 800 gives
            // txtLog a height of 500.
            txtLog.Height = this.Height - d_mh;
            txtLog.Width = this.Width - d_mw;

        }


        //######################################################################
#region Windows フォーム デザイナで生成されたコード
        //######################################################################

        /// <summary>
        /// 必要なデザイナ変数です。
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        private System.Windows.Forms.Button btnClose;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.GroupBox groupBox3;
        /// <summary>
        /// Stored in opt_class_logA, which is passed to DshDebug.enable_log.
        /// </summary>
        private System.Windows.Forms.CheckBox ckClassLog;
        private System.Windows.Forms.CheckBox ckDshdr2Socket;
        private System.Windows.Forms.CheckBox ckGemLibRecvQ;
        private System.Windows.Forms.CheckBox ckGemLibSendQ;
        /// <summary>
        /// Stored in opt_master_trace_log, which is passed to DshDebug.enable_trace_log.
        /// </summary>
        private System.Windows.Forms.CheckBox ckClassLogN;
        /// <summary>
        /// Stored in opt_class_logD, which controls the screen echo in WndProc.
        /// </summary>
        private System.Windows.Forms.CheckBox ckClassLogD;
        private System.Windows.Forms.GroupBox groupBox1;
        /// <summary>
        /// Filled in Load. Its index is the DshDebug class index used by every trace and count
        /// call.
        /// </summary>
        private System.Windows.Forms.ComboBox cbDbgX;
        private System.Windows.Forms.Label label1;
        /// <summary>
        /// Item order ("Disabled", "Enabled") is relied on by btnSet_Click, where index 0 means
        /// disabled.
        /// </summary>
        private System.Windows.Forms.ComboBox cbEnable;
        private System.Windows.Forms.Button btnSet;
        /// <summary>
        /// Multiline text box that OutLog appends to and that is rebuilt from LogList after
        /// trimming.
        /// </summary>
        private System.Windows.Forms.TextBox txtLog;
        private System.Windows.Forms.Button btnErase;
        private System.Windows.Forms.Button btnEnableAll;
        private System.Windows.Forms.Button btnDisableAll;
        private System.Windows.Forms.Button btnAllCount;
        private System.Windows.Forms.Button btnCount;
        private System.Windows.Forms.Button btnNEQ;
        private System.Windows.Forms.Button btnUse;
        private System.Windows.Forms.Button btnClearAllCount;
        private System.Windows.Forms.CheckBox ckEngineMemLeakCheck;
        private System.Windows.Forms.Button btnResetFile;
        private System.Windows.Forms.ToolTip toolTip1;

        /// <summary>
        /// 使用中のリソースをすべてクリーンアップします。
        /// </summary>
        /// <param name="disposing">マネージ リソースが破棄される場合 true、破棄されない場合は false です。</param>
        protected override void Dispose(bool disposing)
        {
            // components is the container that toolTip1 was created with, so disposing it also
            // releases the tool tip.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows フォーム デザイナで生成されたコード

        /// <summary>
        /// デザイナ サポートに必要なメソッドです。このメソッドの内容を
        /// コード エディタで変更しないでください。
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(formDebug));
            this.btnClose = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.groupBox3 = new System.Windows.Forms.GroupBox();
            this.ckEngineMemLeakCheck = new System.Windows.Forms.CheckBox();
            this.ckClassLogD = new System.Windows.Forms.CheckBox();
            this.ckDshdr2Socket = new System.Windows.Forms.CheckBox();
            this.ckGemLibRecvQ = new System.Windows.Forms.CheckBox();
            this.ckGemLibSendQ = new System.Windows.Forms.CheckBox();
            this.ckClassLogN = new System.Windows.Forms.CheckBox();
            this.ckClassLog = new System.Windows.Forms.CheckBox();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.btnClearAllCount = new System.Windows.Forms.Button();
            this.btnNEQ = new System.Windows.Forms.Button();
            this.btnUse = new System.Windows.Forms.Button();
            this.btnAllCount = new System.Windows.Forms.Button();
            this.btnCount = new System.Windows.Forms.Button();
            this.btnEnableAll = new System.Windows.Forms.Button();
            this.btnDisableAll = new System.Windows.Forms.Button();
            this.btnSet = new System.Windows.Forms.Button();
            this.label1 = new System.Windows.Forms.Label();
            this.cbEnable = new System.Windows.Forms.ComboBox();
            this.cbDbgX = new System.Windows.Forms.ComboBox();
            this.txtLog = new System.Windows.Forms.TextBox();
            this.btnErase = new System.Windows.Forms.Button();
            this.btnResetFile = new System.Windows.Forms.Button();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.groupBox3.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnClose
            // 
            this.btnClose.Location = new System.Drawing.Point(362, 241);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(59, 23);
            this.btnClose.TabIndex = 0;
            this.btnClose.Text = "閉じる";
            this.btnClose.UseVisualStyleBackColor = true;
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(6, 200);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(59, 23);
            this.btnOK.TabIndex = 1;
            this.btnOK.Text = "確定";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Visible = false;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // groupBox3
            // 
            this.groupBox3.Controls.Add(this.ckEngineMemLeakCheck);
            this.groupBox3.Controls.Add(this.btnOK);
            this.groupBox3.Controls.Add(this.ckClassLogD);
            this.groupBox3.Controls.Add(this.ckDshdr2Socket);
            this.groupBox3.Controls.Add(this.ckGemLibRecvQ);
            this.groupBox3.Controls.Add(this.ckGemLibSendQ);
            this.groupBox3.Controls.Add(this.ckClassLogN);
            this.groupBox3.Controls.Add(this.ckClassLog);
            this.groupBox3.Location = new System.Drawing.Point(229, 6);
            this.groupBox3.Name = "groupBox3";
            this.groupBox3.Size = new System.Drawing.Size(194, 229);
            this.groupBox3.TabIndex = 4;
            this.groupBox3.TabStop = false;
            this.groupBox3.Text = " Debug Option Setting";
            this.toolTip1.SetToolTip(this.groupBox3, "ﾁｪｯｸされたものが有効です。");
            // 
            // ckEngineMemLeakCheck
            // 
            this.ckEngineMemLeakCheck.AutoSize = true;
            this.ckEngineMemLeakCheck.Location = new System.Drawing.Point(6, 156);
            this.ckEngineMemLeakCheck.Name = "ckEngineMemLeakCheck";
            this.ckEngineMemLeakCheck.Size = new System.Drawing.Size(161, 16);
            this.ckEngineMemLeakCheck.TabIndex = 10;
            this.ckEngineMemLeakCheck.Text = "ｴﾝｼﾞﾝ・ﾒﾓﾘ・ﾘｰｸ・ﾁｪｯｸﾓｰﾄﾞ";
            this.ckEngineMemLeakCheck.UseVisualStyleBackColor = true;
            this.ckEngineMemLeakCheck.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // ckClassLogD
            // 
            this.ckClassLogD.AutoSize = true;
            this.ckClassLogD.Location = new System.Drawing.Point(6, 43);
            this.ckClassLogD.Name = "ckClassLogD";
            this.ckClassLogD.Size = new System.Drawing.Size(126, 16);
            this.ckClassLogD.TabIndex = 9;
            this.ckClassLogD.Text = "ｸﾗｽ・ﾄﾚｰｽ・ﾛｸﾞ表示";
            this.ckClassLogD.UseVisualStyleBackColor = true;
            this.ckClassLogD.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // ckDshdr2Socket
            // 
            this.ckDshdr2Socket.AutoSize = true;
            this.ckDshdr2Socket.Location = new System.Drawing.Point(6, 128);
            this.ckDshdr2Socket.Name = "ckDshdr2Socket";
            this.ckDshdr2Socket.Size = new System.Drawing.Size(186, 16);
            this.ckDshdr2Socket.TabIndex = 8;
            this.ckDshdr2Socket.Text = "Dshdr2ｿｹｯﾄ送受信ﾃﾞｰﾀﾛｸﾞ記録";
            this.ckDshdr2Socket.UseVisualStyleBackColor = true;
            this.ckDshdr2Socket.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // ckGemLibRecvQ
            // 
            this.ckGemLibRecvQ.AutoSize = true;
            this.ckGemLibRecvQ.Location = new System.Drawing.Point(6, 106);
            this.ckGemLibRecvQ.Name = "ckGemLibRecvQ";
            this.ckGemLibRecvQ.Size = new System.Drawing.Size(159, 16);
            this.ckGemLibRecvQ.TabIndex = 7;
            this.ckGemLibRecvQ.Text = "DshEng4 受信ｷｭｰﾛｸﾞ記録";
            this.ckGemLibRecvQ.UseVisualStyleBackColor = true;
            this.ckGemLibRecvQ.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // ckGemLibSendQ
            // 
            this.ckGemLibSendQ.AutoSize = true;
            this.ckGemLibSendQ.Location = new System.Drawing.Point(6, 84);
            this.ckGemLibSendQ.Name = "ckGemLibSendQ";
            this.ckGemLibSendQ.Size = new System.Drawing.Size(159, 16);
            this.ckGemLibSendQ.TabIndex = 6;
            this.ckGemLibSendQ.Text = "DshEng4 送信ｷｭｰﾛｸﾞ記録";
            this.ckGemLibSendQ.UseVisualStyleBackColor = true;
            this.ckGemLibSendQ.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // ckClassLogN
            // 
            this.ckClassLogN.AutoSize = true;
            this.ckClassLogN.Location = new System.Drawing.Point(6, 21);
            this.ckClassLogN.Name = "ckClassLogN";
            this.ckClassLogN.Size = new System.Drawing.Size(126, 16);
            this.ckClassLogN.TabIndex = 5;
            this.ckClassLogN.Text = "ｸﾗｽ・ﾄﾚｰｽ・ﾛｸﾞ記録";
            this.ckClassLogN.UseVisualStyleBackColor = true;
            this.ckClassLogN.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // ckClassLog
            // 
            this.ckClassLog.AutoSize = true;
            this.ckClassLog.Location = new System.Drawing.Point(6, 178);
            this.ckClassLog.Name = "ckClassLog";
            this.ckClassLog.Size = new System.Drawing.Size(148, 16);
            this.ckClassLog.TabIndex = 4;
            this.ckClassLog.Text = "ｸﾗｽﾗｲﾌﾞﾗﾘ処理ログ表示";
            this.ckClassLog.UseVisualStyleBackColor = true;
            this.ckClassLog.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.btnClearAllCount);
            this.groupBox1.Controls.Add(this.btnNEQ);
            this.groupBox1.Controls.Add(this.btnUse);
            this.groupBox1.Controls.Add(this.btnAllCount);
            this.groupBox1.Controls.Add(this.btnCount);
            this.groupBox1.Controls.Add(this.btnEnableAll);
            this.groupBox1.Controls.Add(this.btnDisableAll);
            this.groupBox1.Controls.Add(this.btnSet);
            this.groupBox1.Controls.Add(this.label1);
            this.groupBox1.Controls.Add(this.cbEnable);
            this.groupBox1.Controls.Add(this.cbDbgX);
            this.groupBox1.Location = new System.Drawing.Point(1, 6);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(225, 229);
            this.groupBox1.TabIndex = 5;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "生成/消滅ﾄﾚｰｽOn/Off設定、ｶｳﾝﾄ表示";
            // 
            // btnClearAllCount
            // 
            this.btnClearAllCount.Location = new System.Drawing.Point(118, 65);
            this.btnClearAllCount.Name = "btnClearAllCount";
            this.btnClearAllCount.Size = new System.Drawing.Size(101, 23);
            this.btnClearAllCount.TabIndex = 11;
            this.btnClearAllCount.Text = "全ｸﾗｽｶｳﾝﾄｸﾘｱ";
            this.toolTip1.SetToolTip(this.btnClearAllCount, "全ｸﾗｽのﾄﾚｽｶｳﾝﾄを 0 にします。");
            this.btnClearAllCount.UseVisualStyleBackColor = true;
            this.btnClearAllCount.Click += new System.EventHandler(this.btnClearAllCount_Click);
            // 
            // btnNEQ
            // 
            this.btnNEQ.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.btnNEQ.Location = new System.Drawing.Point(31, 195);
            this.btnNEQ.Name = "btnNEQ";
            this.btnNEQ.Size = new System.Drawing.Size(172, 23);
            this.btnNEQ.TabIndex = 10;
            this.btnNEQ.Text = "new/disｶｳﾝﾄ不一致表示";
            this.toolTip1.SetToolTip(this.btnNEQ, "ConstructとDisposeのカウントが一致しないクラスの情報を表示します。");
            this.btnNEQ.UseVisualStyleBackColor = true;
            this.btnNEQ.Click += new System.EventHandler(this.btnNEQ_Click);
            // 
            // btnUse
            // 
            this.btnUse.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.btnUse.Location = new System.Drawing.Point(31, 162);
            this.btnUse.Name = "btnUse";
            this.btnUse.Size = new System.Drawing.Size(172, 23);
            this.btnUse.TabIndex = 9;
            this.btnUse.Text = "ｸﾗｽ使用実績ｶｳﾝﾄ表示";
            this.toolTip1.SetToolTip(this.btnUse, "使用（Construct）されたｸﾗｽの実績ｶｳﾝﾄ数を表示します。");
            this.btnUse.UseVisualStyleBackColor = true;
            this.btnUse.Click += new System.EventHandler(this.btnUse_Click);
            // 
            // btnAllCount
            // 
            this.btnAllCount.Location = new System.Drawing.Point(118, 129);
            this.btnAllCount.Name = "btnAllCount";
            this.btnAllCount.Size = new System.Drawing.Size(101, 22);
            this.btnAllCount.TabIndex = 8;
            this.btnAllCount.Text = "全ｶｳﾝﾄ表示";
            this.toolTip1.SetToolTip(this.btnAllCount, "全ｸﾗｽのﾄﾚｰｽｶｳﾝﾄを表示します。");
            this.btnAllCount.UseVisualStyleBackColor = true;
            this.btnAllCount.Click += new System.EventHandler(this.btnAllCount_Click);
            // 
            // btnCount
            // 
            this.btnCount.Location = new System.Drawing.Point(6, 128);
            this.btnCount.Name = "btnCount";
            this.btnCount.Size = new System.Drawing.Size(101, 23);
            this.btnCount.TabIndex = 7;
            this.btnCount.Text = "個別ｶｳﾝﾄ表示";
            this.toolTip1.SetToolTip(this.btnCount, "ｸﾗｽ名選択 で選択されたｸﾗｽのﾄﾚｰｽｶｳﾝﾄを表示します。");
            this.btnCount.UseVisualStyleBackColor = true;
            this.btnCount.Click += new System.EventHandler(this.btnCount_Click);
            // 
            // btnEnableAll
            // 
            this.btnEnableAll.Location = new System.Drawing.Point(6, 97);
            this.btnEnableAll.Name = "btnEnableAll";
            this.btnEnableAll.Size = new System.Drawing.Size(101, 23);
            this.btnEnableAll.TabIndex = 6;
            this.btnEnableAll.Text = "全ﾄﾚｰｽ表示On";
            this.toolTip1.SetToolTip(this.btnEnableAll, "全ｸﾗｽのﾄﾚｰｽを有効にします。");
            this.btnEnableAll.UseVisualStyleBackColor = true;
            this.btnEnableAll.Click += new System.EventHandler(this.btnEnableAll_Click);
            // 
            // btnDisableAll
            // 
            this.btnDisableAll.Location = new System.Drawing.Point(118, 97);
            this.btnDisableAll.Name = "btnDisableAll";
            this.btnDisableAll.Size = new System.Drawing.Size(101, 23);
            this.btnDisableAll.TabIndex = 5;
            this.btnDisableAll.Text = "全ﾄﾚｰｽ表示Off";
            this.toolTip1.SetToolTip(this.btnDisableAll, "全ｸﾗｽのﾄﾚｰｽを無効にします。");
            this.btnDisableAll.UseVisualStyleBackColor = true;
            this.btnDisableAll.Click += new System.EventHandler(this.btnDisableAll_Click);
            // 
            // btnSet
            // 
            this.btnSet.Location = new System.Drawing.Point(6, 65);
            this.btnSet.Name = "btnSet";
            this.btnSet.Size = new System.Drawing.Size(101, 23);
            this.btnSet.TabIndex = 3;
            this.btnSet.Text = "個別ﾄﾚｰｽ設定";
            this.toolTip1.SetToolTip(this.btnSet, "ｸﾗｽ名選択で選択されているｸﾗｽの有効/無効を設定します。");
            this.btnSet.UseVisualStyleBackColor = true;
            this.btnSet.Click += new System.EventHandler(this.btnSet_Click);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(15, 21);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(62, 12);
            this.label1.TabIndex = 2;
            this.label1.Text = "ｸﾗｽ名選択";
            // 
            // cbEnable
            // 
            this.cbEnable.FormattingEnabled = true;
            this.cbEnable.Items.AddRange(new object[] {
            "Disabled",
            "Enabled"});
            this.cbEnable.Location = new System.Drawing.Point(152, 36);
            this.cbEnable.Name = "cbEnable";
            this.cbEnable.Size = new System.Drawing.Size(68, 20);
            this.cbEnable.TabIndex = 1;
            // 
            // cbDbgX
            // 
            this.cbDbgX.FormattingEnabled = true;
            this.cbDbgX.Location = new System.Drawing.Point(6, 36);
            this.cbDbgX.Name = "cbDbgX";
            this.cbDbgX.Size = new System.Drawing.Size(140, 20);
            this.cbDbgX.TabIndex = 0;
            // 
            // txtLog
            // 
            this.txtLog.Font = new System.Drawing.Font("ＭＳ 明朝", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.txtLog.Location = new System.Drawing.Point(1, 270);
            this.txtLog.Multiline = true;
            this.txtLog.Name = "txtLog";
            this.txtLog.ScrollBars = System.Windows.Forms.ScrollBars.Both;
            this.txtLog.Size = new System.Drawing.Size(423, 400);
            this.txtLog.TabIndex = 6;
            // 
            // btnErase
            // 
            this.btnErase.Location = new System.Drawing.Point(7, 241);
            this.btnErase.Name = "btnErase";
            this.btnErase.Size = new System.Drawing.Size(54, 23);
            this.btnErase.TabIndex = 7;
            this.btnErase.Text = "メモ消去";
            this.btnErase.UseVisualStyleBackColor = true;
            this.btnErase.Click += new System.EventHandler(this.btnErase_Click);
            // 
            // btnResetFile
            // 
            this.btnResetFile.Location = new System.Drawing.Point(191, 241);
            this.btnResetFile.Name = "btnResetFile";
            this.btnResetFile.Size = new System.Drawing.Size(83, 23);
            this.btnResetFile.TabIndex = 8;
            this.btnResetFile.Text = "ﾌｧｲﾙ・ﾘｾｯﾄ";
            this.toolTip1.SetToolTip(this.btnResetFile, "Logﾌｧｲﾙ debug.logを空にします。");
            this.btnResetFile.UseVisualStyleBackColor = true;
            this.btnResetFile.Click += new System.EventHandler(this.btnResetFile_Click);
            // 
            // formDebug
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(423, 669);
            this.Controls.Add(this.btnResetFile);
            this.Controls.Add(this.btnErase);
            this.Controls.Add(this.txtLog);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.groupBox3);
            this.Controls.Add(this.btnClose);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "formDebug";
            this.Text = "クラス・トレース情報の参照/設定とオプション設定";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formDebug_FormClosing);
            this.Load += new System.EventHandler(this.formDebug_Load);
            this.Resize += new System.EventHandler(this.formDebug_Resize);
            this.groupBox3.ResumeLayout(false);
            this.groupBox3.PerformLayout();
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        //######################################################################
#endregion

    }           // class formDebug 
}
