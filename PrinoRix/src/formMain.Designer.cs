namespace PrinoRix
{
    partial class formMain
    {
        /// <summary>
        /// 必要なデザイナ変数です。
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// 使用中のリソースをすべてクリーンアップします。
        /// </summary>
        /// <param name="disposing">マネージ リソースを破棄する場合は true を指定し、その他の場合は false。</param>
        protected override void Dispose(bool disposing)
        {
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(formMain));
            this.txtLog = new System.Windows.Forms.TextBox();
            this.grpState = new System.Windows.Forms.GroupBox();
            this.label8 = new System.Windows.Forms.Label();
            this.cbSendMode = new System.Windows.Forms.ComboBox();
            this.lampComm = new System.Windows.Forms.Panel();
            this.label2 = new System.Windows.Forms.Label();
            this.lampHSMS = new System.Windows.Forms.Panel();
            this.label1 = new System.Windows.Forms.Label();
            this.btnStart = new System.Windows.Forms.Button();
            this.btnStop = new System.Windows.Forms.Button();
            this.timer_monitor = new System.Windows.Forms.Timer(this.components);
            this.grpV = new System.Windows.Forms.GroupBox();
            this.btnGetVal = new System.Windows.Forms.Button();
            this.btnRefresh = new System.Windows.Forms.Button();
            this.btnGetInfo = new System.Windows.Forms.Button();
            this.label7 = new System.Windows.Forms.Label();
            this.cbVSel = new System.Windows.Forms.ComboBox();
            this.label6 = new System.Windows.Forms.Label();
            this.txtVVal = new System.Windows.Forms.TextBox();
            this.btnVSet = new System.Windows.Forms.Button();
            this.btnVGet = new System.Windows.Forms.Button();
            this.btnVList = new System.Windows.Forms.Button();
            this.cbV = new System.Windows.Forms.ComboBox();
            this.label3 = new System.Windows.Forms.Label();
            this.grpS6F11 = new System.Windows.Forms.GroupBox();
            this.btnLink = new System.Windows.Forms.Button();
            this.btnCEList = new System.Windows.Forms.Button();
            this.btnS6F11 = new System.Windows.Forms.Button();
            this.cbCE = new System.Windows.Forms.ComboBox();
            this.label4 = new System.Windows.Forms.Label();
            this.grpS5F1 = new System.Windows.Forms.GroupBox();
            this.btnALList = new System.Windows.Forms.Button();
            this.btnS5F1 = new System.Windows.Forms.Button();
            this.cbAL = new System.Windows.Forms.ComboBox();
            this.label5 = new System.Windows.Forms.Label();
            this.btnErase = new System.Windows.Forms.Button();
            this.ｂｔｎLogMon2 = new System.Windows.Forms.Button();
            this.btnEnable = new System.Windows.Forms.Button();
            this.btnDisable = new System.Windows.Forms.Button();
            this.btnS1F1Option = new System.Windows.Forms.Button();
            this.btnCancelEnable = new System.Windows.Forms.Button();
            this.btnGetIntPtr = new System.Windows.Forms.Button();
            this.grpForm = new System.Windows.Forms.GroupBox();
            this.btnEc = new System.Windows.Forms.Button();
            this.btnSv = new System.Windows.Forms.Button();
            this.btnDv = new System.Windows.Forms.Button();
            this.btnV = new System.Windows.Forms.Button();
            this.btnCE = new System.Windows.Forms.Button();
            this.btnAl = new System.Windows.Forms.Button();
            this.btnLimit = new System.Windows.Forms.Button();
            this.btnCar = new System.Windows.Forms.Button();
            this.btnSubst = new System.Windows.Forms.Button();
            this.btnPrj = new System.Windows.Forms.Button();
            this.btnRcp = new System.Windows.Forms.Button();
            this.btnFpp = new System.Windows.Forms.Button();
            this.btnDebug = new System.Windows.Forms.Button();
            this.grpWp = new System.Windows.Forms.GroupBox();
            this.btnWpStart = new System.Windows.Forms.Button();
            this.btnWpStop = new System.Windows.Forms.Button();
            this.lampWpLoad = new System.Windows.Forms.Panel();
            this.label10 = new System.Windows.Forms.Label();
            this.lampWpProc = new System.Windows.Forms.Panel();
            this.label11 = new System.Windows.Forms.Label();
            this.lampWpUnload = new System.Windows.Forms.Panel();
            this.label12 = new System.Windows.Forms.Label();
            this.grpTool = new System.Windows.Forms.GroupBox();
            this.label9 = new System.Windows.Forms.Label();
            this.cbDataFormat = new System.Windows.Forms.ComboBox();
            this.btnAckSet = new System.Windows.Forms.Button();
            this.btnRpDgv = new System.Windows.Forms.Button();
            this.label13 = new System.Windows.Forms.Label();
            this.cbBackup = new System.Windows.Forms.ComboBox();
            this.btnBackup = new System.Windows.Forms.Button();
            this.grpState.SuspendLayout();
            this.grpV.SuspendLayout();
            this.grpS6F11.SuspendLayout();
            this.grpS5F1.SuspendLayout();
            this.grpForm.SuspendLayout();
            this.grpWp.SuspendLayout();
            this.grpTool.SuspendLayout();
            this.SuspendLayout();
            // 
            // txtLog
            // 
            this.txtLog.Font = new System.Drawing.Font("ＭＳ 明朝", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.txtLog.Location = new System.Drawing.Point(477, 4);
            this.txtLog.Multiline = true;
            this.txtLog.Name = "txtLog";
            this.txtLog.ScrollBars = System.Windows.Forms.ScrollBars.Both;
            this.txtLog.Size = new System.Drawing.Size(367, 383);
            this.txtLog.TabIndex = 20;
            // 
            // grpState
            // 
            this.grpState.Controls.Add(this.label8);
            this.grpState.Controls.Add(this.cbSendMode);
            this.grpState.Controls.Add(this.lampComm);
            this.grpState.Controls.Add(this.label2);
            this.grpState.Controls.Add(this.lampHSMS);
            this.grpState.Controls.Add(this.label1);
            this.grpState.Location = new System.Drawing.Point(12, 12);
            this.grpState.Name = "grpState";
            this.grpState.Size = new System.Drawing.Size(314, 40);
            this.grpState.TabIndex = 1;
            this.grpState.TabStop = false;
            this.grpState.Text = "通信状態　通信ﾓｰﾄﾞ";
            // 
            // label8
            // 
            this.label8.AutoSize = true;
            this.label8.Location = new System.Drawing.Point(166, 19);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(53, 12);
            this.label8.TabIndex = 10;
            this.label8.Text = "送信ﾓｰﾄﾞ";
            // 
            // cbSendMode
            // 
            this.cbSendMode.FormattingEnabled = true;
            this.cbSendMode.Items.AddRange(new object[] {
            "non-block",
            "block(wait)"});
            this.cbSendMode.Location = new System.Drawing.Point(220, 14);
            this.cbSendMode.Name = "cbSendMode";
            this.cbSendMode.Size = new System.Drawing.Size(88, 20);
            this.cbSendMode.TabIndex = 9;
            // 
            // lampComm
            // 
            this.lampComm.BackColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lampComm.Location = new System.Drawing.Point(85, 17);
            this.lampComm.Name = "lampComm";
            this.lampComm.Size = new System.Drawing.Size(15, 13);
            this.lampComm.TabIndex = 4;
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(103, 19);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(53, 12);
            this.label2.TabIndex = 3;
            this.label2.Text = "通信確立";
            // 
            // lampHSMS
            // 
            this.lampHSMS.BackColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lampHSMS.Location = new System.Drawing.Point(12, 18);
            this.lampHSMS.Name = "lampHSMS";
            this.lampHSMS.Size = new System.Drawing.Size(15, 13);
            this.lampHSMS.TabIndex = 2;
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(30, 20);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(36, 12);
            this.label1.TabIndex = 1;
            this.label1.Text = "HSMS";
            // 
            // btnStart
            // 
            this.btnStart.Location = new System.Drawing.Point(379, 12);
            this.btnStart.Name = "btnStart";
            this.btnStart.Size = new System.Drawing.Size(75, 23);
            this.btnStart.TabIndex = 0;
            this.btnStart.Text = "ｴﾝｼﾞﾝ開始";
            this.btnStart.UseVisualStyleBackColor = true;
            this.btnStart.Click += new System.EventHandler(this.btnStart_Click);
            // 
            // btnStop
            // 
            this.btnStop.Location = new System.Drawing.Point(379, 41);
            this.btnStop.Name = "btnStop";
            this.btnStop.Size = new System.Drawing.Size(75, 23);
            this.btnStop.TabIndex = 3;
            this.btnStop.Text = "ｴﾝｼﾞﾝ停止";
            this.btnStop.UseVisualStyleBackColor = true;
            this.btnStop.Click += new System.EventHandler(this.btnStop_Click);
            // 
            // timer_monitor
            // 
            this.timer_monitor.Interval = 500;
            this.timer_monitor.Tick += new System.EventHandler(this.timer_monitor_Tick);
            // 
            // grpV
            // 
            this.grpV.Controls.Add(this.btnGetIntPtr);
            this.grpV.Controls.Add(this.btnGetVal);
            this.grpV.Controls.Add(this.btnRefresh);
            this.grpV.Controls.Add(this.btnGetInfo);
            this.grpV.Controls.Add(this.label7);
            this.grpV.Controls.Add(this.cbVSel);
            this.grpV.Controls.Add(this.label6);
            this.grpV.Controls.Add(this.txtVVal);
            this.grpV.Controls.Add(this.btnVSet);
            this.grpV.Controls.Add(this.btnVGet);
            this.grpV.Controls.Add(this.btnVList);
            this.grpV.Controls.Add(this.cbV);
            this.grpV.Controls.Add(this.label3);
            this.grpV.Location = new System.Drawing.Point(12, 98);
            this.grpV.Name = "grpV";
            this.grpV.Size = new System.Drawing.Size(459, 135);
            this.grpV.TabIndex = 4;
            this.grpV.TabStop = false;
            this.grpV.Text = "変数値設定";
            // 
            // btnGetVal
            // 
            this.btnGetVal.Location = new System.Drawing.Point(296, 97);
            this.btnGetVal.Name = "btnGetVal";
            this.btnGetVal.Size = new System.Drawing.Size(75, 23);
            this.btnGetVal.TabIndex = 12;
            this.btnGetVal.Text = "値再取得";
            this.btnGetVal.UseVisualStyleBackColor = true;
            this.btnGetVal.Click += new System.EventHandler(this.btnGetVal_Click);
            // 
            // btnRefresh
            // 
            this.btnRefresh.Location = new System.Drawing.Point(95, 97);
            this.btnRefresh.Name = "btnRefresh";
            this.btnRefresh.Size = new System.Drawing.Size(73, 23);
            this.btnRefresh.TabIndex = 11;
            this.btnRefresh.Text = "情報読直し";
            this.btnRefresh.UseVisualStyleBackColor = true;
            this.btnRefresh.Click += new System.EventHandler(this.btnRefresh_Click);
            // 
            // btnGetInfo
            // 
            this.btnGetInfo.Location = new System.Drawing.Point(95, 68);
            this.btnGetInfo.Name = "btnGetInfo";
            this.btnGetInfo.Size = new System.Drawing.Size(75, 23);
            this.btnGetInfo.TabIndex = 10;
            this.btnGetInfo.Text = "ID情報取得";
            this.btnGetInfo.UseVisualStyleBackColor = true;
            this.btnGetInfo.Click += new System.EventHandler(this.btnGetInfo_Click);
            // 
            // label7
            // 
            this.label7.AutoSize = true;
            this.label7.Location = new System.Drawing.Point(10, 23);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(37, 12);
            this.label7.TabIndex = 9;
            this.label7.Text = "V選択";
            // 
            // cbVSel
            // 
            this.cbVSel.FormattingEnabled = true;
            this.cbVSel.Items.AddRange(new object[] {
            "EC",
            "SV",
            "DVVAL",
            "V (all)"});
            this.cbVSel.Location = new System.Drawing.Point(12, 38);
            this.cbVSel.Name = "cbVSel";
            this.cbVSel.Size = new System.Drawing.Size(67, 20);
            this.cbVSel.TabIndex = 8;
            this.cbVSel.SelectedValueChanged += new System.EventHandler(this.cbVSel_SelectedValueChanged);
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Location = new System.Drawing.Point(282, 23);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(41, 12);
            this.label6.TabIndex = 7;
            this.label6.Text = "設定値";
            // 
            // txtVVal
            // 
            this.txtVVal.Location = new System.Drawing.Point(284, 38);
            this.txtVVal.Name = "txtVVal";
            this.txtVVal.Size = new System.Drawing.Size(168, 19);
            this.txtVVal.TabIndex = 5;
            // 
            // btnVSet
            // 
            this.btnVSet.Location = new System.Drawing.Point(378, 67);
            this.btnVSet.Name = "btnVSet";
            this.btnVSet.Size = new System.Drawing.Size(75, 23);
            this.btnVSet.TabIndex = 4;
            this.btnVSet.Text = "値設定";
            this.btnVSet.UseVisualStyleBackColor = true;
            this.btnVSet.Click += new System.EventHandler(this.btnVSet_Click);
            // 
            // btnVGet
            // 
            this.btnVGet.Location = new System.Drawing.Point(296, 67);
            this.btnVGet.Name = "btnVGet";
            this.btnVGet.Size = new System.Drawing.Size(75, 23);
            this.btnVGet.TabIndex = 3;
            this.btnVGet.Text = "値取得";
            this.btnVGet.UseVisualStyleBackColor = true;
            this.btnVGet.Click += new System.EventHandler(this.btnVGet_Click);
            // 
            // btnVList
            // 
            this.btnVList.Location = new System.Drawing.Point(12, 68);
            this.btnVList.Name = "btnVList";
            this.btnVList.Size = new System.Drawing.Size(75, 23);
            this.btnVList.TabIndex = 2;
            this.btnVList.Text = "一覧表示";
            this.btnVList.UseVisualStyleBackColor = true;
            this.btnVList.Click += new System.EventHandler(this.btnVList_Click);
            // 
            // cbV
            // 
            this.cbV.FormattingEnabled = true;
            this.cbV.Location = new System.Drawing.Point(85, 38);
            this.cbV.Name = "cbV";
            this.cbV.Size = new System.Drawing.Size(193, 20);
            this.cbV.TabIndex = 1;
            this.cbV.SelectedIndexChanged += new System.EventHandler(this.cbV_SelectedIndexChanged);
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(72, 23);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(16, 12);
            this.label3.TabIndex = 0;
            this.label3.Text = "ID";
            // 
            // grpS6F11
            // 
            this.grpS6F11.Controls.Add(this.btnLink);
            this.grpS6F11.Controls.Add(this.btnCEList);
            this.grpS6F11.Controls.Add(this.btnS6F11);
            this.grpS6F11.Controls.Add(this.cbCE);
            this.grpS6F11.Controls.Add(this.label4);
            this.grpS6F11.Location = new System.Drawing.Point(223, 253);
            this.grpS6F11.Name = "grpS6F11";
            this.grpS6F11.Size = new System.Drawing.Size(248, 100);
            this.grpS6F11.TabIndex = 5;
            this.grpS6F11.TabStop = false;
            this.grpS6F11.Text = "S6F11送信";
            // 
            // btnLink
            // 
            this.btnLink.Location = new System.Drawing.Point(87, 65);
            this.btnLink.Name = "btnLink";
            this.btnLink.Size = new System.Drawing.Size(75, 23);
            this.btnLink.TabIndex = 7;
            this.btnLink.Text = "ﾘﾝｸ情報";
            this.btnLink.UseVisualStyleBackColor = true;
            this.btnLink.Click += new System.EventHandler(this.btnLink_Click);
            // 
            // btnCEList
            // 
            this.btnCEList.Location = new System.Drawing.Point(6, 65);
            this.btnCEList.Name = "btnCEList";
            this.btnCEList.Size = new System.Drawing.Size(75, 23);
            this.btnCEList.TabIndex = 6;
            this.btnCEList.Text = "一覧表示";
            this.btnCEList.UseVisualStyleBackColor = true;
            this.btnCEList.Click += new System.EventHandler(this.btnCEList_Click);
            // 
            // btnS6F11
            // 
            this.btnS6F11.Location = new System.Drawing.Point(168, 65);
            this.btnS6F11.Name = "btnS6F11";
            this.btnS6F11.Size = new System.Drawing.Size(75, 23);
            this.btnS6F11.TabIndex = 5;
            this.btnS6F11.Text = "S6F11送信";
            this.btnS6F11.UseVisualStyleBackColor = true;
            this.btnS6F11.Click += new System.EventHandler(this.btnS6F11_Click);
            // 
            // cbCE
            // 
            this.cbCE.FormattingEnabled = true;
            this.cbCE.Location = new System.Drawing.Point(21, 36);
            this.cbCE.Name = "cbCE";
            this.cbCE.Size = new System.Drawing.Size(158, 20);
            this.cbCE.TabIndex = 4;
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Location = new System.Drawing.Point(20, 21);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(31, 12);
            this.label4.TabIndex = 3;
            this.label4.Text = "CEID";
            // 
            // grpS5F1
            // 
            this.grpS5F1.Controls.Add(this.btnALList);
            this.grpS5F1.Controls.Add(this.btnS5F1);
            this.grpS5F1.Controls.Add(this.cbAL);
            this.grpS5F1.Controls.Add(this.label5);
            this.grpS5F1.Location = new System.Drawing.Point(12, 253);
            this.grpS5F1.Name = "grpS5F1";
            this.grpS5F1.Size = new System.Drawing.Size(194, 100);
            this.grpS5F1.TabIndex = 6;
            this.grpS5F1.TabStop = false;
            this.grpS5F1.Text = "S5F1送信";
            // 
            // btnALList
            // 
            this.btnALList.Location = new System.Drawing.Point(16, 65);
            this.btnALList.Name = "btnALList";
            this.btnALList.Size = new System.Drawing.Size(75, 23);
            this.btnALList.TabIndex = 6;
            this.btnALList.Text = "一覧表示";
            this.btnALList.UseVisualStyleBackColor = true;
            this.btnALList.Click += new System.EventHandler(this.btnALList_Click);
            // 
            // btnS5F1
            // 
            this.btnS5F1.Location = new System.Drawing.Point(99, 65);
            this.btnS5F1.Name = "btnS5F1";
            this.btnS5F1.Size = new System.Drawing.Size(75, 23);
            this.btnS5F1.TabIndex = 5;
            this.btnS5F1.Text = "S5F1送信";
            this.btnS5F1.UseVisualStyleBackColor = true;
            this.btnS5F1.Click += new System.EventHandler(this.btnS5F1_Click);
            // 
            // cbAL
            // 
            this.cbAL.FormattingEnabled = true;
            this.cbAL.Location = new System.Drawing.Point(16, 36);
            this.cbAL.Name = "cbAL";
            this.cbAL.Size = new System.Drawing.Size(158, 20);
            this.cbAL.TabIndex = 4;
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Location = new System.Drawing.Point(16, 21);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(30, 12);
            this.label5.TabIndex = 3;
            this.label5.Text = "ALID";
            // 
            // btnErase
            // 
            this.btnErase.Location = new System.Drawing.Point(379, 359);
            this.btnErase.Name = "btnErase";
            this.btnErase.Size = new System.Drawing.Size(92, 23);
            this.btnErase.TabIndex = 7;
            this.btnErase.Text = "ﾛｸﾞ画面消去";
            this.btnErase.UseVisualStyleBackColor = true;
            this.btnErase.Click += new System.EventHandler(this.btnErase_Click);
            // 
            // ｂｔｎLogMon2
            // 
            this.ｂｔｎLogMon2.Location = new System.Drawing.Point(211, 359);
            this.ｂｔｎLogMon2.Name = "ｂｔｎLogMon2";
            this.ｂｔｎLogMon2.Size = new System.Drawing.Size(150, 23);
            this.ｂｔｎLogMon2.TabIndex = 8;
            this.ｂｔｎLogMon2.Text = "HSMS通信ﾛｸﾞﾓﾆﾀｰ起動";
            this.ｂｔｎLogMon2.UseVisualStyleBackColor = true;
            this.ｂｔｎLogMon2.Click += new System.EventHandler(this.ｂｔｎLogMon2_Click);
            // 
            // btnEnable
            // 
            this.btnEnable.Location = new System.Drawing.Point(296, 63);
            this.btnEnable.Name = "btnEnable";
            this.btnEnable.Size = new System.Drawing.Size(75, 23);
            this.btnEnable.TabIndex = 21;
            this.btnEnable.Text = "Enable";
            this.btnEnable.UseVisualStyleBackColor = true;
            this.btnEnable.Click += new System.EventHandler(this.btnEnable_Click);
            // 
            // btnDisable
            // 
            this.btnDisable.Location = new System.Drawing.Point(117, 63);
            this.btnDisable.Name = "btnDisable";
            this.btnDisable.Size = new System.Drawing.Size(75, 23);
            this.btnDisable.TabIndex = 22;
            this.btnDisable.Text = "Disable";
            this.btnDisable.UseVisualStyleBackColor = true;
            this.btnDisable.Click += new System.EventHandler(this.btnDisable_Click);
            // 
            // btnS1F1Option
            // 
            this.btnS1F1Option.Location = new System.Drawing.Point(12, 63);
            this.btnS1F1Option.Name = "btnS1F1Option";
            this.btnS1F1Option.Size = new System.Drawing.Size(99, 23);
            this.btnS1F1Option.TabIndex = 23;
            this.btnS1F1Option.Text = "S1F1_OPTION";
            this.btnS1F1Option.UseVisualStyleBackColor = true;
            this.btnS1F1Option.Click += new System.EventHandler(this.btnS1F1Option_Click);
            // 
            // btnCancelEnable
            // 
            this.btnCancelEnable.Location = new System.Drawing.Point(198, 63);
            this.btnCancelEnable.Name = "btnCancelEnable";
            this.btnCancelEnable.Size = new System.Drawing.Size(92, 23);
            this.btnCancelEnable.TabIndex = 24;
            this.btnCancelEnable.Text = "EnableCancel";
            this.btnCancelEnable.UseVisualStyleBackColor = true;
            this.btnCancelEnable.Click += new System.EventHandler(this.btnCancelEnable_Click);
            // 
            // btnGetIntPtr
            // 
            this.btnGetIntPtr.Location = new System.Drawing.Point(377, 96);
            this.btnGetIntPtr.Name = "btnGetIntPtr";
            this.btnGetIntPtr.Size = new System.Drawing.Size(75, 23);
            this.btnGetIntPtr.TabIndex = 13;
            this.btnGetIntPtr.Text = "IntPtr取得";
            this.btnGetIntPtr.UseVisualStyleBackColor = true;
            this.btnGetIntPtr.Click += new System.EventHandler(this.btnGetIntPtr_Click);
            // 
            // grpForm
            // 
            this.grpForm.Controls.Add(this.btnEc);
            this.grpForm.Controls.Add(this.btnSv);
            this.grpForm.Controls.Add(this.btnDv);
            this.grpForm.Controls.Add(this.btnV);
            this.grpForm.Controls.Add(this.btnCE);
            this.grpForm.Controls.Add(this.btnAl);
            this.grpForm.Controls.Add(this.btnLimit);
            this.grpForm.Controls.Add(this.btnCar);
            this.grpForm.Controls.Add(this.btnSubst);
            this.grpForm.Controls.Add(this.btnPrj);
            this.grpForm.Controls.Add(this.btnRcp);
            this.grpForm.Controls.Add(this.btnFpp);
            this.grpForm.Controls.Add(this.btnDebug);
            this.grpForm.Location = new System.Drawing.Point(12, 392);
            this.grpForm.Name = "grpForm";
            this.grpForm.Size = new System.Drawing.Size(459, 80);
            this.grpForm.TabIndex = 25;
            this.grpForm.TabStop = false;
            this.grpForm.Text = "ﾃｽﾄ画面";
            // 
            // btnEc
            // 
            this.btnEc.Location = new System.Drawing.Point(6, 18);
            this.btnEc.Name = "btnEc";
            this.btnEc.Size = new System.Drawing.Size(60, 23);
            this.btnEc.TabIndex = 0;
            this.btnEc.Text = "EC";
            this.btnEc.UseVisualStyleBackColor = true;
            this.btnEc.Click += new System.EventHandler(this.btnEc_Click);
            // 
            // btnSv
            // 
            this.btnSv.Location = new System.Drawing.Point(70, 18);
            this.btnSv.Name = "btnSv";
            this.btnSv.Size = new System.Drawing.Size(60, 23);
            this.btnSv.TabIndex = 1;
            this.btnSv.Text = "SV";
            this.btnSv.UseVisualStyleBackColor = true;
            this.btnSv.Click += new System.EventHandler(this.btnSv_Click);
            // 
            // btnDv
            // 
            this.btnDv.Location = new System.Drawing.Point(134, 18);
            this.btnDv.Name = "btnDv";
            this.btnDv.Size = new System.Drawing.Size(60, 23);
            this.btnDv.TabIndex = 2;
            this.btnDv.Text = "DVVAL";
            this.btnDv.UseVisualStyleBackColor = true;
            this.btnDv.Click += new System.EventHandler(this.btnDv_Click);
            // 
            // btnV
            // 
            this.btnV.Location = new System.Drawing.Point(198, 18);
            this.btnV.Name = "btnV";
            this.btnV.Size = new System.Drawing.Size(60, 23);
            this.btnV.TabIndex = 3;
            this.btnV.Text = "V";
            this.btnV.UseVisualStyleBackColor = true;
            this.btnV.Click += new System.EventHandler(this.btnV_Click);
            // 
            // btnCE
            // 
            this.btnCE.Location = new System.Drawing.Point(262, 18);
            this.btnCE.Name = "btnCE";
            this.btnCE.Size = new System.Drawing.Size(60, 23);
            this.btnCE.TabIndex = 4;
            this.btnCE.Text = "CE";
            this.btnCE.UseVisualStyleBackColor = true;
            this.btnCE.Click += new System.EventHandler(this.btnCE_Click);
            // 
            // btnAl
            // 
            this.btnAl.Location = new System.Drawing.Point(326, 18);
            this.btnAl.Name = "btnAl";
            this.btnAl.Size = new System.Drawing.Size(60, 23);
            this.btnAl.TabIndex = 5;
            this.btnAl.Text = "AL";
            this.btnAl.UseVisualStyleBackColor = true;
            this.btnAl.Click += new System.EventHandler(this.btnAl_Click);
            // 
            // btnLimit
            // 
            this.btnLimit.Location = new System.Drawing.Point(390, 18);
            this.btnLimit.Name = "btnLimit";
            this.btnLimit.Size = new System.Drawing.Size(60, 23);
            this.btnLimit.TabIndex = 6;
            this.btnLimit.Text = "LIMIT";
            this.btnLimit.UseVisualStyleBackColor = true;
            this.btnLimit.Click += new System.EventHandler(this.btnLimit_Click);
            // 
            // btnCar
            // 
            this.btnCar.Location = new System.Drawing.Point(6, 47);
            this.btnCar.Name = "btnCar";
            this.btnCar.Size = new System.Drawing.Size(60, 23);
            this.btnCar.TabIndex = 7;
            this.btnCar.Text = "CAR";
            this.btnCar.UseVisualStyleBackColor = true;
            this.btnCar.Click += new System.EventHandler(this.btnCar_Click);
            // 
            // btnSubst
            // 
            this.btnSubst.Location = new System.Drawing.Point(70, 47);
            this.btnSubst.Name = "btnSubst";
            this.btnSubst.Size = new System.Drawing.Size(60, 23);
            this.btnSubst.TabIndex = 8;
            this.btnSubst.Text = "SUBST";
            this.btnSubst.UseVisualStyleBackColor = true;
            this.btnSubst.Click += new System.EventHandler(this.btnSubst_Click);
            // 
            // btnPrj
            // 
            this.btnPrj.Location = new System.Drawing.Point(134, 47);
            this.btnPrj.Name = "btnPrj";
            this.btnPrj.Size = new System.Drawing.Size(60, 23);
            this.btnPrj.TabIndex = 9;
            this.btnPrj.Text = "PRJ";
            this.btnPrj.UseVisualStyleBackColor = true;
            this.btnPrj.Click += new System.EventHandler(this.btnPrj_Click);
            // 
            // btnRcp
            // 
            this.btnRcp.Location = new System.Drawing.Point(198, 47);
            this.btnRcp.Name = "btnRcp";
            this.btnRcp.Size = new System.Drawing.Size(60, 23);
            this.btnRcp.TabIndex = 10;
            this.btnRcp.Text = "RCP";
            this.btnRcp.UseVisualStyleBackColor = true;
            this.btnRcp.Click += new System.EventHandler(this.btnRcp_Click);
            // 
            // btnFpp
            // 
            this.btnFpp.Location = new System.Drawing.Point(262, 47);
            this.btnFpp.Name = "btnFpp";
            this.btnFpp.Size = new System.Drawing.Size(60, 23);
            this.btnFpp.TabIndex = 11;
            this.btnFpp.Text = "FPP";
            this.btnFpp.UseVisualStyleBackColor = true;
            this.btnFpp.Click += new System.EventHandler(this.btnFpp_Click);
            // 
            // btnDebug
            // 
            this.btnDebug.Location = new System.Drawing.Point(326, 47);
            this.btnDebug.Name = "btnDebug";
            this.btnDebug.Size = new System.Drawing.Size(60, 23);
            this.btnDebug.TabIndex = 12;
            this.btnDebug.Text = "Debug";
            this.btnDebug.UseVisualStyleBackColor = true;
            this.btnDebug.Click += new System.EventHandler(this.btnDebug_Click);
            // 
            // grpWp
            // 
            this.grpWp.Controls.Add(this.label12);
            this.grpWp.Controls.Add(this.lampWpUnload);
            this.grpWp.Controls.Add(this.label11);
            this.grpWp.Controls.Add(this.lampWpProc);
            this.grpWp.Controls.Add(this.label10);
            this.grpWp.Controls.Add(this.lampWpLoad);
            this.grpWp.Controls.Add(this.btnWpStop);
            this.grpWp.Controls.Add(this.btnWpStart);
            this.grpWp.Location = new System.Drawing.Point(12, 478);
            this.grpWp.Name = "grpWp";
            this.grpWp.Size = new System.Drawing.Size(459, 50);
            this.grpWp.TabIndex = 26;
            this.grpWp.TabStop = false;
            this.grpWp.Text = "WP (Load / Proc / Unload)";
            // 
            // btnWpStart
            // 
            this.btnWpStart.Location = new System.Drawing.Point(6, 18);
            this.btnWpStart.Name = "btnWpStart";
            this.btnWpStart.Size = new System.Drawing.Size(75, 23);
            this.btnWpStart.TabIndex = 0;
            this.btnWpStart.Text = "WP開始";
            this.btnWpStart.UseVisualStyleBackColor = true;
            this.btnWpStart.Click += new System.EventHandler(this.btnWpStart_Click);
            // 
            // btnWpStop
            // 
            this.btnWpStop.Location = new System.Drawing.Point(87, 18);
            this.btnWpStop.Name = "btnWpStop";
            this.btnWpStop.Size = new System.Drawing.Size(75, 23);
            this.btnWpStop.TabIndex = 1;
            this.btnWpStop.Text = "WP停止";
            this.btnWpStop.UseVisualStyleBackColor = true;
            this.btnWpStop.Click += new System.EventHandler(this.btnWpStop_Click);
            // 
            // lampWpLoad
            // 
            this.lampWpLoad.BackColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lampWpLoad.Location = new System.Drawing.Point(190, 23);
            this.lampWpLoad.Name = "lampWpLoad";
            this.lampWpLoad.Size = new System.Drawing.Size(15, 13);
            this.lampWpLoad.TabIndex = 2;
            // 
            // label10
            // 
            this.label10.AutoSize = true;
            this.label10.Location = new System.Drawing.Point(208, 24);
            this.label10.Name = "label10";
            this.label10.Size = new System.Drawing.Size(29, 12);
            this.label10.TabIndex = 3;
            this.label10.Text = "Load";
            // 
            // lampWpProc
            // 
            this.lampWpProc.BackColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lampWpProc.Location = new System.Drawing.Point(270, 23);
            this.lampWpProc.Name = "lampWpProc";
            this.lampWpProc.Size = new System.Drawing.Size(15, 13);
            this.lampWpProc.TabIndex = 4;
            // 
            // label11
            // 
            this.label11.AutoSize = true;
            this.label11.Location = new System.Drawing.Point(288, 24);
            this.label11.Name = "label11";
            this.label11.Size = new System.Drawing.Size(29, 12);
            this.label11.TabIndex = 5;
            this.label11.Text = "Proc";
            // 
            // lampWpUnload
            // 
            this.lampWpUnload.BackColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lampWpUnload.Location = new System.Drawing.Point(350, 23);
            this.lampWpUnload.Name = "lampWpUnload";
            this.lampWpUnload.Size = new System.Drawing.Size(15, 13);
            this.lampWpUnload.TabIndex = 6;
            // 
            // label12
            // 
            this.label12.AutoSize = true;
            this.label12.Location = new System.Drawing.Point(368, 24);
            this.label12.Name = "label12";
            this.label12.Size = new System.Drawing.Size(41, 12);
            this.label12.TabIndex = 7;
            this.label12.Text = "Unload";
            // 
            // grpTool
            // 
            this.grpTool.Controls.Add(this.btnBackup);
            this.grpTool.Controls.Add(this.cbBackup);
            this.grpTool.Controls.Add(this.label13);
            this.grpTool.Controls.Add(this.btnRpDgv);
            this.grpTool.Controls.Add(this.btnAckSet);
            this.grpTool.Controls.Add(this.cbDataFormat);
            this.grpTool.Controls.Add(this.label9);
            this.grpTool.Location = new System.Drawing.Point(477, 392);
            this.grpTool.Name = "grpTool";
            this.grpTool.Size = new System.Drawing.Size(367, 136);
            this.grpTool.TabIndex = 27;
            this.grpTool.TabStop = false;
            this.grpTool.Text = "設定・点検";
            // 
            // label9
            // 
            this.label9.AutoSize = true;
            this.label9.Location = new System.Drawing.Point(6, 22);
            this.label9.Name = "label9";
            this.label9.Size = new System.Drawing.Size(53, 12);
            this.label9.TabIndex = 0;
            this.label9.Text = "ﾃﾞｰﾀ形式";
            // 
            // cbDataFormat
            // 
            this.cbDataFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbDataFormat.FormattingEnabled = true;
            this.cbDataFormat.Items.AddRange(new object[] {
            "std : U4",
            "U4",
            "142/242 : U2"});
            this.cbDataFormat.Location = new System.Drawing.Point(86, 18);
            this.cbDataFormat.Name = "cbDataFormat";
            this.cbDataFormat.Size = new System.Drawing.Size(120, 20);
            this.cbDataFormat.TabIndex = 1;
            // 
            // btnAckSet
            // 
            this.btnAckSet.Location = new System.Drawing.Point(6, 50);
            this.btnAckSet.Name = "btnAckSet";
            this.btnAckSet.Size = new System.Drawing.Size(120, 23);
            this.btnAckSet.TabIndex = 2;
            this.btnAckSet.Text = "応答ｺｰﾄﾞ設定";
            this.btnAckSet.UseVisualStyleBackColor = true;
            this.btnAckSet.Click += new System.EventHandler(this.btnAckSet_Click);
            // 
            // btnRpDgv
            // 
            this.btnRpDgv.Location = new System.Drawing.Point(132, 50);
            this.btnRpDgv.Name = "btnRpDgv";
            this.btnRpDgv.Size = new System.Drawing.Size(120, 23);
            this.btnRpDgv.TabIndex = 3;
            this.btnRpDgv.Text = "ﾚﾎﾟｰﾄ一覧表";
            this.btnRpDgv.UseVisualStyleBackColor = true;
            this.btnRpDgv.Click += new System.EventHandler(this.btnRpDgv_Click);
            // 
            // label13
            // 
            this.label13.AutoSize = true;
            this.label13.Location = new System.Drawing.Point(6, 88);
            this.label13.Name = "label13";
            this.label13.Size = new System.Drawing.Size(77, 12);
            this.label13.TabIndex = 4;
            this.label13.Text = "ﾊﾞｯｸｱｯﾌﾟ点検";
            // 
            // cbBackup
            // 
            this.cbBackup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbBackup.FormattingEnabled = true;
            this.cbBackup.Items.AddRange(new object[] {
            "all",
            "EC",
            "SV",
            "DV",
            "RP",
            "CE",
            "PP",
            "RCP",
            "CAR",
            "SUBST",
            "PRJ",
            "CJ"});
            this.cbBackup.Location = new System.Drawing.Point(86, 84);
            this.cbBackup.Name = "cbBackup";
            this.cbBackup.Size = new System.Drawing.Size(80, 20);
            this.cbBackup.TabIndex = 5;
            // 
            // btnBackup
            // 
            this.btnBackup.Location = new System.Drawing.Point(172, 82);
            this.btnBackup.Name = "btnBackup";
            this.btnBackup.Size = new System.Drawing.Size(75, 23);
            this.btnBackup.TabIndex = 6;
            this.btnBackup.Text = "点検";
            this.btnBackup.UseVisualStyleBackColor = true;
            this.btnBackup.Click += new System.EventHandler(this.btnBackup_Click);
            // 
            // formMain
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(845, 535);
            this.Controls.Add(this.grpTool);
            this.Controls.Add(this.grpWp);
            this.Controls.Add(this.grpForm);
            this.Controls.Add(this.btnCancelEnable);
            this.Controls.Add(this.btnS1F1Option);
            this.Controls.Add(this.btnDisable);
            this.Controls.Add(this.btnEnable);
            this.Controls.Add(this.ｂｔｎLogMon2);
            this.Controls.Add(this.btnErase);
            this.Controls.Add(this.grpS5F1);
            this.Controls.Add(this.grpS6F11);
            this.Controls.Add(this.grpV);
            this.Controls.Add(this.btnStop);
            this.Controls.Add(this.btnStart);
            this.Controls.Add(this.grpState);
            this.Controls.Add(this.txtLog);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "formMain";
            this.Text = "Eng4Class Small Demo Program (C#) ";
            this.Load += new System.EventHandler(this.formMain_Load);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formMain_FormClosing);
            this.grpState.ResumeLayout(false);
            this.grpState.PerformLayout();
            this.grpV.ResumeLayout(false);
            this.grpV.PerformLayout();
            this.grpS6F11.ResumeLayout(false);
            this.grpS6F11.PerformLayout();
            this.grpS5F1.ResumeLayout(false);
            this.grpS5F1.PerformLayout();
            this.grpForm.ResumeLayout(false);
            this.grpWp.ResumeLayout(false);
            this.grpWp.PerformLayout();
            this.grpTool.ResumeLayout(false);
            this.grpTool.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.TextBox txtLog;
        private System.Windows.Forms.GroupBox grpState;
        private System.Windows.Forms.Button btnStart;
        private System.Windows.Forms.Button btnStop;
        private System.Windows.Forms.Timer timer_monitor;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Panel lampHSMS;
        private System.Windows.Forms.Panel lampComm;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.GroupBox grpV;
        private System.Windows.Forms.GroupBox grpS6F11;
        private System.Windows.Forms.GroupBox grpS5F1;
        private System.Windows.Forms.ComboBox cbV;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Button btnVList;
        private System.Windows.Forms.Button btnS6F11;
        private System.Windows.Forms.ComboBox cbCE;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Button btnS5F1;
        private System.Windows.Forms.ComboBox cbAL;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.Button btnVSet;
        private System.Windows.Forms.Button btnVGet;
        private System.Windows.Forms.TextBox txtVVal;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.ComboBox cbVSel;
        private System.Windows.Forms.Button btnCEList;
        private System.Windows.Forms.Button btnALList;
        private System.Windows.Forms.Label label8;
        private System.Windows.Forms.ComboBox cbSendMode;
        private System.Windows.Forms.Button btnErase;
        private System.Windows.Forms.Button btnGetInfo;
        private System.Windows.Forms.Button btnLink;
        private System.Windows.Forms.Button ｂｔｎLogMon2;
        private System.Windows.Forms.Button btnEnable;
        private System.Windows.Forms.Button btnDisable;
        private System.Windows.Forms.Button btnS1F1Option;
        private System.Windows.Forms.Button btnCancelEnable;
        private System.Windows.Forms.Button btnRefresh;
        private System.Windows.Forms.Button btnGetVal;
        private System.Windows.Forms.Button btnGetIntPtr;
        private System.Windows.Forms.GroupBox grpForm;
        public System.Windows.Forms.Button btnEc;
        public System.Windows.Forms.Button btnSv;
        public System.Windows.Forms.Button btnDv;
        public System.Windows.Forms.Button btnV;
        public System.Windows.Forms.Button btnCE;
        public System.Windows.Forms.Button btnAl;
        public System.Windows.Forms.Button btnLimit;
        public System.Windows.Forms.Button btnCar;
        public System.Windows.Forms.Button btnSubst;
        public System.Windows.Forms.Button btnPrj;
        public System.Windows.Forms.Button btnRcp;
        public System.Windows.Forms.Button btnFpp;
        public System.Windows.Forms.Button btnDebug;
        private System.Windows.Forms.GroupBox grpWp;
        private System.Windows.Forms.Button btnWpStart;
        private System.Windows.Forms.Button btnWpStop;
        private System.Windows.Forms.Panel lampWpLoad;
        private System.Windows.Forms.Label label10;
        private System.Windows.Forms.Panel lampWpProc;
        private System.Windows.Forms.Label label11;
        private System.Windows.Forms.Panel lampWpUnload;
        private System.Windows.Forms.Label label12;
        private System.Windows.Forms.GroupBox grpTool;
        private System.Windows.Forms.Label label9;
        private System.Windows.Forms.ComboBox cbDataFormat;
        public System.Windows.Forms.Button btnAckSet;
        private System.Windows.Forms.Button btnRpDgv;
        private System.Windows.Forms.Label label13;
        private System.Windows.Forms.ComboBox cbBackup;
        private System.Windows.Forms.Button btnBackup;
    }
}
