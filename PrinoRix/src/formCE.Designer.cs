namespace PrinoRix
{
    partial class formCE
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.cbOnOff = new System.Windows.Forms.ComboBox();
            this.getAllRpid = new System.Windows.Forms.Button();
            this.btnGetRpid = new System.Windows.Forms.Button();
            this.btnGetEnabled = new System.Windows.Forms.Button();
            this.btnSetEnable = new System.Windows.Forms.Button();
            this.btnName = new System.Windows.Forms.Button();
            this.btnQuit = new System.Windows.Forms.Button();
            this.btnGetList = new System.Windows.Forms.Button();
            this.cbId = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.btnCount = new System.Windows.Forms.Button();
            this.cbOrder = new System.Windows.Forms.ComboBox();
            this.label2 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.cbTarget = new System.Windows.Forms.ComboBox();
            this.btnGetContent = new System.Windows.Forms.Button();
            this.btnRefresh = new System.Windows.Forms.Button();
            this.grbS6F11 = new System.Windows.Forms.GroupBox();
            this.label5 = new System.Windows.Forms.Label();
            this.cbWaitMode = new System.Windows.Forms.ComboBox();
            this.label7 = new System.Windows.Forms.Label();
            this.cbBlock = new System.Windows.Forms.ComboBox();
            this.label9 = new System.Windows.Forms.Label();
            this.cbCeDisp = new System.Windows.Forms.ComboBox();
            this.txtCount = new System.Windows.Forms.TextBox();
            this.cbCeid = new System.Windows.Forms.ComboBox();
            this.label4 = new System.Windows.Forms.Label();
            this.btnContS6F11 = new System.Windows.Forms.Button();
            this.btnNEvent = new System.Windows.Forms.Button();
            this.grbInfo = new System.Windows.Forms.GroupBox();
            this.timer1 = new System.Windows.Forms.Timer(this.components);
            this.btnShowDgv = new System.Windows.Forms.Button();
            this.grbS6F11.SuspendLayout();
            this.grbInfo.SuspendLayout();
            this.SuspendLayout();

            this.cbOnOff.Items.AddRange(new object[] {
            "OFF(0)",
            "ON(1)"});
            this.cbOnOff.Location = new System.Drawing.Point(137, 84);
            this.cbOnOff.Name = "cbOnOff";
            this.cbOnOff.Size = new System.Drawing.Size(60, 20);
            this.cbOnOff.TabIndex = 61;
            this.cbOnOff.Text = "OFF(0)";

            this.getAllRpid.Location = new System.Drawing.Point(12, 185);
            this.getAllRpid.Name = "getAllRpid";
            this.getAllRpid.Size = new System.Drawing.Size(104, 23);
            this.getAllRpid.TabIndex = 60;
            this.getAllRpid.Text = "全ﾘﾝｸRP取得";
            this.getAllRpid.Click += new System.EventHandler(this.getAllRpid_Click);

            this.btnGetRpid.Location = new System.Drawing.Point(12, 151);
            this.btnGetRpid.Name = "btnGetRpid";
            this.btnGetRpid.Size = new System.Drawing.Size(104, 23);
            this.btnGetRpid.TabIndex = 59;
            this.btnGetRpid.Text = "ﾘﾝｸRP取得";
            this.btnGetRpid.Click += new System.EventHandler(this.btnGetRpid_Click);

            this.btnGetEnabled.Location = new System.Drawing.Point(211, 91);
            this.btnGetEnabled.Name = "btnGetEnabled";
            this.btnGetEnabled.Size = new System.Drawing.Size(104, 23);
            this.btnGetEnabled.TabIndex = 58;
            this.btnGetEnabled.Text = "有効/無効取得";
            this.btnGetEnabled.Click += new System.EventHandler(this.btnGetEnabled_Click);

            this.btnSetEnable.Location = new System.Drawing.Point(12, 89);
            this.btnSetEnable.Name = "btnSetEnable";
            this.btnSetEnable.Size = new System.Drawing.Size(104, 23);
            this.btnSetEnable.TabIndex = 57;
            this.btnSetEnable.Text = "有効/無効設定";
            this.btnSetEnable.Click += new System.EventHandler(this.btnSetEnable_Click);

            this.btnName.Location = new System.Drawing.Point(211, 58);
            this.btnName.Name = "btnName";
            this.btnName.Size = new System.Drawing.Size(104, 23);
            this.btnName.TabIndex = 56;
            this.btnName.Text = "CE名取得";
            this.btnName.Click += new System.EventHandler(this.btnName_Click);

            this.btnQuit.Location = new System.Drawing.Point(279, 369);
            this.btnQuit.Name = "btnQuit";
            this.btnQuit.Size = new System.Drawing.Size(45, 23);
            this.btnQuit.TabIndex = 55;
            this.btnQuit.Text = "閉じる";
            this.btnQuit.Click += new System.EventHandler(this.btnQuit_Click);

            this.btnGetList.Location = new System.Drawing.Point(12, 58);
            this.btnGetList.Name = "btnGetList";
            this.btnGetList.Size = new System.Drawing.Size(104, 23);
            this.btnGetList.TabIndex = 54;
            this.btnGetList.Text = "IDﾘｽﾄ表示";
            this.btnGetList.Click += new System.EventHandler(this.btnGetList_Click);

            this.cbId.Location = new System.Drawing.Point(71, 26);
            this.cbId.Name = "cbId";
            this.cbId.Size = new System.Drawing.Size(168, 20);
            this.cbId.TabIndex = 53;
            this.cbId.Text = "comboBox1";

            this.label1.Location = new System.Drawing.Point(8, 24);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(56, 16);
            this.label1.TabIndex = 52;
            this.label1.Text = "CEID選択";

            this.btnCount.Location = new System.Drawing.Point(211, 151);
            this.btnCount.Name = "btnCount";
            this.btnCount.Size = new System.Drawing.Size(104, 23);
            this.btnCount.TabIndex = 64;
            this.btnCount.Text = "ﾘﾝｸRP数取得";
            this.btnCount.Click += new System.EventHandler(this.btnCount_Click);

            this.cbOrder.FormattingEnabled = true;
            this.cbOrder.Items.AddRange(new object[] {
            " 0",
            " 1",
            " 2",
            " 3",
            " 4",
            " 5",
            " 6",
            " 7",
            " 8",
            " 9",
            " 10",
            " 11",
            " 12",
            " 13",
            " 14",
            " 15"});
            this.cbOrder.Location = new System.Drawing.Point(122, 170);
            this.cbOrder.Name = "cbOrder";
            this.cbOrder.Size = new System.Drawing.Size(62, 20);
            this.cbOrder.TabIndex = 85;

            this.label2.Location = new System.Drawing.Point(122, 151);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(80, 16);
            this.label2.TabIndex = 63;
            this.label2.Text = "順位(0,1,2..)";

            this.label3.Location = new System.Drawing.Point(6, 121);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(122, 15);
            this.label3.TabIndex = 88;
            this.label3.Text = "ｲﾍﾞﾝﾄﾚﾎﾟｰﾄ有効/無効";

            this.cbTarget.Items.AddRange(new object[] {
            "個別",
            "全部"});
            this.cbTarget.Location = new System.Drawing.Point(140, 123);
            this.cbTarget.Name = "cbTarget";
            this.cbTarget.Size = new System.Drawing.Size(60, 20);
            this.cbTarget.TabIndex = 87;
            this.cbTarget.Text = "comboBox1";

            this.btnGetContent.Location = new System.Drawing.Point(211, 185);
            this.btnGetContent.Name = "btnGetContent";
            this.btnGetContent.Size = new System.Drawing.Size(104, 23);
            this.btnGetContent.TabIndex = 92;
            this.btnGetContent.Text = "CEｺﾝﾃﾝﾄ取得";
            this.btnGetContent.Click += new System.EventHandler(this.btnGetContent_Click);

            this.btnRefresh.Location = new System.Drawing.Point(259, 19);
            this.btnRefresh.Name = "btnRefresh";
            this.btnRefresh.Size = new System.Drawing.Size(47, 23);
            this.btnRefresh.TabIndex = 96;
            this.btnRefresh.Text = "更新";
            this.btnRefresh.Click += new System.EventHandler(this.btnRefresh_Click);

            this.grbS6F11.Controls.Add(this.label5);
            this.grbS6F11.Controls.Add(this.cbWaitMode);
            this.grbS6F11.Controls.Add(this.label7);
            this.grbS6F11.Controls.Add(this.cbBlock);
            this.grbS6F11.Controls.Add(this.label9);
            this.grbS6F11.Controls.Add(this.cbCeDisp);
            this.grbS6F11.Controls.Add(this.txtCount);
            this.grbS6F11.Controls.Add(this.cbCeid);
            this.grbS6F11.Controls.Add(this.label4);
            this.grbS6F11.Controls.Add(this.btnContS6F11);
            this.grbS6F11.Controls.Add(this.btnNEvent);
            this.grbS6F11.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.grbS6F11.Location = new System.Drawing.Point(4, 224);
            this.grbS6F11.Name = "grbS6F11";
            this.grbS6F11.Size = new System.Drawing.Size(320, 139);
            this.grbS6F11.TabIndex = 97;
            this.grbS6F11.TabStop = false;
            this.grbS6F11.Text = "イベント通知";

            this.label5.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.label5.Location = new System.Drawing.Point(18, 99);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(104, 17);
            this.label5.TabIndex = 96;
            this.label5.Text = "連続送信条件";
            this.label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;

            this.cbWaitMode.Font = new System.Drawing.Font("ＭＳ 明朝", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.cbWaitMode.Items.AddRange(new object[] {
            "通常（条件なし）",
            "S6F12 待ちなしで   5 回で停止",
            "S6F12 待ちなしで  10 回で停止",
            "S6F12 待ちなしで  20 回で停止",
            "S6F12 待ちなしで  50 回で停止",
            "S6F12 待ちなしで 100 回で停止",
            "S6F12 待ちなしで 150 回で停止",
            "S6F12 待ちなしで 200 回で停止",
            "S6F12 待ちなしで 500 回で停止"});
            this.cbWaitMode.Location = new System.Drawing.Point(118, 99);
            this.cbWaitMode.Name = "cbWaitMode";
            this.cbWaitMode.Size = new System.Drawing.Size(193, 20);
            this.cbWaitMode.TabIndex = 95;

            this.label7.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.label7.Location = new System.Drawing.Point(126, 76);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(60, 20);
            this.label7.TabIndex = 94;
            this.label7.Text = "送信ﾓｰﾄﾞ";

            this.cbBlock.Font = new System.Drawing.Font("ＭＳ 明朝", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.cbBlock.Items.AddRange(new object[] {
            "非ﾌﾞﾛｯｸﾓｰﾄﾞ",
            "ﾌﾞﾛｯｸﾓｰﾄﾞ"});
            this.cbBlock.Location = new System.Drawing.Point(188, 72);
            this.cbBlock.Name = "cbBlock";
            this.cbBlock.Size = new System.Drawing.Size(90, 20);
            this.cbBlock.TabIndex = 93;

            this.label9.Location = new System.Drawing.Point(125, 49);
            this.label9.Name = "label9";
            this.label9.Size = new System.Drawing.Size(60, 17);
            this.label9.TabIndex = 73;
            this.label9.Text = "表示指定";

            this.cbCeDisp.Font = new System.Drawing.Font("ＭＳ 明朝", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.cbCeDisp.Items.AddRange(new object[] {
            " 簡単",
            " 詳細(V)"});
            this.cbCeDisp.Location = new System.Drawing.Point(188, 46);
            this.cbCeDisp.Name = "cbCeDisp";
            this.cbCeDisp.Size = new System.Drawing.Size(72, 20);
            this.cbCeDisp.TabIndex = 72;
            this.cbCeDisp.SelectedIndexChanged += new System.EventHandler(this.cbCeDisp_SelectedIndexChanged);

            this.txtCount.Location = new System.Drawing.Point(263, 47);
            this.txtCount.Name = "txtCount";
            this.txtCount.Size = new System.Drawing.Size(49, 19);
            this.txtCount.TabIndex = 17;
            this.txtCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;

            this.cbCeid.Font = new System.Drawing.Font("ＭＳ 明朝", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.cbCeid.Location = new System.Drawing.Point(160, 17);
            this.cbCeid.Name = "cbCeid";
            this.cbCeid.Size = new System.Drawing.Size(152, 20);
            this.cbCeid.TabIndex = 4;

            this.label4.Location = new System.Drawing.Point(128, 17);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(32, 16);
            this.label4.TabIndex = 3;
            this.label4.Text = "ceid";

            this.btnContS6F11.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.btnContS6F11.Location = new System.Drawing.Point(8, 44);
            this.btnContS6F11.Name = "btnContS6F11";
            this.btnContS6F11.Size = new System.Drawing.Size(114, 23);
            this.btnContS6F11.TabIndex = 2;
            this.btnContS6F11.Text = "連続送信開始";
            this.btnContS6F11.Click += new System.EventHandler(this.btnContS6F11_Click);

            this.btnNEvent.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.btnNEvent.Location = new System.Drawing.Point(8, 17);
            this.btnNEvent.Name = "btnNEvent";
            this.btnNEvent.Size = new System.Drawing.Size(114, 23);
            this.btnNEvent.TabIndex = 0;
            this.btnNEvent.Text = "ｲﾍﾞﾝﾄ通知(S6F11)";
            this.btnNEvent.Click += new System.EventHandler(this.btnNEvent_Click);

            this.grbInfo.Controls.Add(this.label1);
            this.grbInfo.Controls.Add(this.btnRefresh);
            this.grbInfo.Controls.Add(this.label3);
            this.grbInfo.Controls.Add(this.cbOnOff);
            this.grbInfo.Location = new System.Drawing.Point(4, 5);
            this.grbInfo.Name = "grbInfo";
            this.grbInfo.Size = new System.Drawing.Size(320, 213);
            this.grbInfo.TabIndex = 98;
            this.grbInfo.TabStop = false;
            this.grbInfo.Text = "情報操作";

            this.timer1.Tick += new System.EventHandler(this.timer1_Tick);

            this.btnShowDgv.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(192)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
            this.btnShowDgv.Location = new System.Drawing.Point(12, 369);
            this.btnShowDgv.Name = "btnShowDgv";
            this.btnShowDgv.Size = new System.Drawing.Size(104, 23);
            this.btnShowDgv.TabIndex = 99;
            this.btnShowDgv.Text = "情報一覧表";
            this.btnShowDgv.UseVisualStyleBackColor = false;
            this.btnShowDgv.Click += new System.EventHandler(this.btnShowDgv_Click);

            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(329, 397);
            this.Controls.Add(this.btnShowDgv);
            this.Controls.Add(this.grbS6F11);
            this.Controls.Add(this.btnGetContent);
            this.Controls.Add(this.cbTarget);
            this.Controls.Add(this.cbOrder);
            this.Controls.Add(this.btnCount);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.getAllRpid);
            this.Controls.Add(this.btnGetRpid);
            this.Controls.Add(this.btnGetEnabled);
            this.Controls.Add(this.btnSetEnable);
            this.Controls.Add(this.btnName);
            this.Controls.Add(this.btnQuit);
            this.Controls.Add(this.btnGetList);
            this.Controls.Add(this.cbId);
            this.Controls.Add(this.grbInfo);
            this.Name = "formCE";
            this.Text = "formCE";
            this.Load += new System.EventHandler(this.formCE_Load);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formCE_FormClosing);
            this.grbS6F11.ResumeLayout(false);
            this.grbS6F11.PerformLayout();
            this.grbInfo.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        internal System.Windows.Forms.ComboBox cbOnOff;
        internal System.Windows.Forms.Button getAllRpid;
        internal System.Windows.Forms.Button btnGetRpid;
        internal System.Windows.Forms.Button btnGetEnabled;
        internal System.Windows.Forms.Button btnSetEnable;
        internal System.Windows.Forms.Button btnName;
        internal System.Windows.Forms.Button btnQuit;
        internal System.Windows.Forms.Button btnGetList;
        internal System.Windows.Forms.ComboBox cbId;
        internal System.Windows.Forms.Label label1;
        internal System.Windows.Forms.Button btnCount;
        internal System.Windows.Forms.ComboBox cbOrder;
        internal System.Windows.Forms.Label label2;
        internal System.Windows.Forms.Label label3;
        internal System.Windows.Forms.ComboBox cbTarget;
        internal System.Windows.Forms.Button btnGetContent;
        internal System.Windows.Forms.Button btnRefresh;
        internal System.Windows.Forms.GroupBox grbS6F11;
        internal System.Windows.Forms.Label label9;
        internal System.Windows.Forms.ComboBox cbCeDisp;
        private System.Windows.Forms.TextBox txtCount;
        internal System.Windows.Forms.ComboBox cbCeid;
        internal System.Windows.Forms.Label label4;
        internal System.Windows.Forms.Button btnContS6F11;
        internal System.Windows.Forms.Button btnNEvent;
        private System.Windows.Forms.GroupBox grbInfo;
        internal System.Windows.Forms.Label label7;
        internal System.Windows.Forms.ComboBox cbBlock;
        private System.Windows.Forms.Timer timer1;
        internal System.Windows.Forms.Button btnShowDgv;
        internal System.Windows.Forms.Label label5;
        internal System.Windows.Forms.ComboBox cbWaitMode;
    }
}
