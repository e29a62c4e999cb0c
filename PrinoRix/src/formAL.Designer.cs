namespace PrinoRix
{
    partial class formAL
    {
        /// <summary>
        /// 必要なデザイナ変数です。
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// 使用中のリソースをすべてクリーンアップします。
        /// </summary>
        /// <param name="disposing">マネージ リソースが破棄される場合 true、破棄されない場合は false です。</param>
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
            this.btnCeOff = new System.Windows.Forms.Button();
            this.btnCeOn = new System.Windows.Forms.Button();
            this.btnAltx = new System.Windows.Forms.Button();
            this.btnAlcd = new System.Windows.Forms.Button();
            this.cbOnOff = new System.Windows.Forms.ComboBox();
            this.btnGetEnabled = new System.Windows.Forms.Button();
            this.btnSetEnable = new System.Windows.Forms.Button();
            this.btnName = new System.Windows.Forms.Button();
            this.btnQuit = new System.Windows.Forms.Button();
            this.btnGetList = new System.Windows.Forms.Button();
            this.cbId = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.cbTarget = new System.Windows.Forms.ComboBox();
            this.grbInfo = new System.Windows.Forms.GroupBox();
            this.txtAltx = new System.Windows.Forms.TextBox();
            this.txtAlcd = new System.Windows.Forms.TextBox();
            this.label8 = new System.Windows.Forms.Label();
            this.label6 = new System.Windows.Forms.Label();
            this.gbS5F1 = new System.Windows.Forms.GroupBox();
            this.label7 = new System.Windows.Forms.Label();
            this.cbBlock = new System.Windows.Forms.ComboBox();
            this.txtS5F1Count = new System.Windows.Forms.TextBox();
            this.btnContS5F1 = new System.Windows.Forms.Button();
            this.label4 = new System.Windows.Forms.Label();
            this.cbOccurRecovery = new System.Windows.Forms.ComboBox();
            this.cbAlid = new System.Windows.Forms.ComboBox();
            this.label5 = new System.Windows.Forms.Label();
            this.btnNAlarm = new System.Windows.Forms.Button();
            this.timer1 = new System.Windows.Forms.Timer(this.components);
            this.btnShowDgv = new System.Windows.Forms.Button();
            this.grbInfo.SuspendLayout();
            this.gbS5F1.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnCeOff
            // 
            this.btnCeOff.Location = new System.Drawing.Point(120, 234);
            this.btnCeOff.Name = "btnCeOff";
            this.btnCeOff.Size = new System.Drawing.Size(104, 23);
            this.btnCeOff.TabIndex = 73;
            this.btnCeOff.Text = "OFF時CEID取得";
            this.btnCeOff.Click += new System.EventHandler(this.btnCeOff_Click);
            // 
            // btnCeOn
            // 
            this.btnCeOn.Location = new System.Drawing.Point(7, 234);
            this.btnCeOn.Name = "btnCeOn";
            this.btnCeOn.Size = new System.Drawing.Size(104, 23);
            this.btnCeOn.TabIndex = 72;
            this.btnCeOn.Text = "ON時CEID取得";
            this.btnCeOn.Click += new System.EventHandler(this.btnCeOn_Click);
            // 
            // btnAltx
            // 
            this.btnAltx.Location = new System.Drawing.Point(118, 130);
            this.btnAltx.Name = "btnAltx";
            this.btnAltx.Size = new System.Drawing.Size(104, 23);
            this.btnAltx.TabIndex = 71;
            this.btnAltx.Text = "ALTX取得";
            this.btnAltx.Click += new System.EventHandler(this.btnAltx_Click);
            // 
            // btnAlcd
            // 
            this.btnAlcd.Location = new System.Drawing.Point(7, 130);
            this.btnAlcd.Name = "btnAlcd";
            this.btnAlcd.Size = new System.Drawing.Size(104, 23);
            this.btnAlcd.TabIndex = 70;
            this.btnAlcd.Text = "ALCD取得";
            this.btnAlcd.Click += new System.EventHandler(this.btnAlcd_Click);
            // 
            // cbOnOff
            // 
            this.cbOnOff.Items.AddRange(new object[] {
            "OFF(0)",
            "ON(1)"});
            this.cbOnOff.Location = new System.Drawing.Point(118, 179);
            this.cbOnOff.Name = "cbOnOff";
            this.cbOnOff.Size = new System.Drawing.Size(62, 20);
            this.cbOnOff.TabIndex = 69;
            this.cbOnOff.Text = "OFF(0)";
            // 
            // btnGetEnabled
            // 
            this.btnGetEnabled.Location = new System.Drawing.Point(11, 209);
            this.btnGetEnabled.Name = "btnGetEnabled";
            this.btnGetEnabled.Size = new System.Drawing.Size(104, 23);
            this.btnGetEnabled.TabIndex = 68;
            this.btnGetEnabled.Text = "有効/無効取得";
            this.btnGetEnabled.Click += new System.EventHandler(this.btnGetEnabled_Click);
            // 
            // btnSetEnable
            // 
            this.btnSetEnable.Location = new System.Drawing.Point(8, 176);
            this.btnSetEnable.Name = "btnSetEnable";
            this.btnSetEnable.Size = new System.Drawing.Size(104, 23);
            this.btnSetEnable.TabIndex = 67;
            this.btnSetEnable.Text = "有効/無効設定";
            this.btnSetEnable.Click += new System.EventHandler(this.btnSetEnable_Click);
            // 
            // btnName
            // 
            this.btnName.Location = new System.Drawing.Point(118, 101);
            this.btnName.Name = "btnName";
            this.btnName.Size = new System.Drawing.Size(104, 23);
            this.btnName.TabIndex = 66;
            this.btnName.Text = "ｱﾗｰﾑ名取得";
            this.btnName.Click += new System.EventHandler(this.btnName_Click);
            // 
            // btnQuit
            // 
            this.btnQuit.Location = new System.Drawing.Point(270, 380);
            this.btnQuit.Name = "btnQuit";
            this.btnQuit.Size = new System.Drawing.Size(44, 23);
            this.btnQuit.TabIndex = 65;
            this.btnQuit.Text = "閉じる";
            this.btnQuit.Click += new System.EventHandler(this.btnQuit_Click);
            // 
            // btnGetList
            // 
            this.btnGetList.Location = new System.Drawing.Point(11, 105);
            this.btnGetList.Name = "btnGetList";
            this.btnGetList.Size = new System.Drawing.Size(104, 23);
            this.btnGetList.TabIndex = 64;
            this.btnGetList.Text = "IDﾘｽﾄ表示";
            this.btnGetList.Click += new System.EventHandler(this.btnGetList_Click);
            // 
            // cbId
            // 
            this.cbId.Location = new System.Drawing.Point(75, 21);
            this.cbId.Name = "cbId";
            this.cbId.Size = new System.Drawing.Size(168, 20);
            this.cbId.TabIndex = 63;
            this.cbId.Text = "comboBox1";
            this.cbId.SelectedIndexChanged += new System.EventHandler(this.cbId_SelectedIndexChanged);
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(11, 21);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(56, 16);
            this.label1.TabIndex = 62;
            this.label1.Text = "ALID選択";
            // 
            // label3
            // 
            this.label3.Location = new System.Drawing.Point(191, 160);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(119, 17);
            this.label3.TabIndex = 81;
            this.label3.Text = "対象ALID(個別/全部)";
            // 
            // label2
            // 
            this.label2.Location = new System.Drawing.Point(116, 160);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(62, 17);
            this.label2.TabIndex = 80;
            this.label2.Text = "有効/無効";
            // 
            // cbTarget
            // 
            this.cbTarget.Items.AddRange(new object[] {
            "個別ALID",
            "全ALID"});
            this.cbTarget.Location = new System.Drawing.Point(193, 179);
            this.cbTarget.Name = "cbTarget";
            this.cbTarget.Size = new System.Drawing.Size(89, 20);
            this.cbTarget.TabIndex = 79;
            this.cbTarget.Text = "comboBox1";
            // 
            // grbInfo
            // 
            this.grbInfo.Controls.Add(this.txtAltx);
            this.grbInfo.Controls.Add(this.btnAlcd);
            this.grbInfo.Controls.Add(this.txtAlcd);
            this.grbInfo.Controls.Add(this.label8);
            this.grbInfo.Controls.Add(this.label6);
            this.grbInfo.Controls.Add(this.label2);
            this.grbInfo.Controls.Add(this.btnCeOn);
            this.grbInfo.Controls.Add(this.btnCeOff);
            this.grbInfo.Controls.Add(this.btnAltx);
            this.grbInfo.Controls.Add(this.label3);
            this.grbInfo.Controls.Add(this.btnSetEnable);
            this.grbInfo.Controls.Add(this.cbTarget);
            this.grbInfo.Controls.Add(this.btnName);
            this.grbInfo.Controls.Add(this.cbOnOff);
            this.grbInfo.Location = new System.Drawing.Point(4, 4);
            this.grbInfo.Name = "grbInfo";
            this.grbInfo.Size = new System.Drawing.Size(334, 267);
            this.grbInfo.TabIndex = 82;
            this.grbInfo.TabStop = false;
            this.grbInfo.Text = "情報操作";
            // 
            // txtAltx
            // 
            this.txtAltx.BackColor = System.Drawing.Color.Silver;
            this.txtAltx.Location = new System.Drawing.Point(71, 68);
            this.txtAltx.Name = "txtAltx";
            this.txtAltx.ReadOnly = true;
            this.txtAltx.Size = new System.Drawing.Size(257, 19);
            this.txtAltx.TabIndex = 93;
            this.txtAltx.Text = "1234567890123456789012345678901234567890";
            // 
            // txtAlcd
            // 
            this.txtAlcd.BackColor = System.Drawing.Color.Silver;
            this.txtAlcd.Location = new System.Drawing.Point(71, 43);
            this.txtAlcd.Name = "txtAlcd";
            this.txtAlcd.ReadOnly = true;
            this.txtAlcd.Size = new System.Drawing.Size(49, 19);
            this.txtAlcd.TabIndex = 92;
            this.txtAlcd.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // label8
            // 
            this.label8.Location = new System.Drawing.Point(28, 70);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(36, 14);
            this.label8.TabIndex = 91;
            this.label8.Text = "ALTX";
            // 
            // label6
            // 
            this.label6.Location = new System.Drawing.Point(28, 45);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(45, 17);
            this.label6.TabIndex = 90;
            this.label6.Text = "ＡＬＣD";
            // 
            // gbS5F1
            // 
            this.gbS5F1.Controls.Add(this.label7);
            this.gbS5F1.Controls.Add(this.cbBlock);
            this.gbS5F1.Controls.Add(this.txtS5F1Count);
            this.gbS5F1.Controls.Add(this.btnContS5F1);
            this.gbS5F1.Controls.Add(this.label4);
            this.gbS5F1.Controls.Add(this.cbOccurRecovery);
            this.gbS5F1.Controls.Add(this.cbAlid);
            this.gbS5F1.Controls.Add(this.label5);
            this.gbS5F1.Controls.Add(this.btnNAlarm);
            this.gbS5F1.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.gbS5F1.Location = new System.Drawing.Point(4, 277);
            this.gbS5F1.Name = "gbS5F1";
            this.gbS5F1.Size = new System.Drawing.Size(334, 97);
            this.gbS5F1.TabIndex = 83;
            this.gbS5F1.TabStop = false;
            this.gbS5F1.Text = "ｱﾗｰﾑ通知";
            // 
            // label7
            // 
            this.label7.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.label7.Location = new System.Drawing.Point(118, 74);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(67, 17);
            this.label7.TabIndex = 92;
            this.label7.Text = "送信ﾓｰﾄﾞ";
            // 
            // cbBlock
            // 
            this.cbBlock.Font = new System.Drawing.Font("ＭＳ 明朝", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.cbBlock.Items.AddRange(new object[] {
            "非ﾌﾞﾛｯｸﾓｰﾄﾞ",
            "ﾌﾞﾛｯｸﾓｰﾄﾞ"});
            this.cbBlock.Location = new System.Drawing.Point(186, 71);
            this.cbBlock.Name = "cbBlock";
            this.cbBlock.Size = new System.Drawing.Size(90, 20);
            this.cbBlock.TabIndex = 91;
            // 
            // txtS5F1Count
            // 
            this.txtS5F1Count.Location = new System.Drawing.Point(261, 44);
            this.txtS5F1Count.Name = "txtS5F1Count";
            this.txtS5F1Count.Size = new System.Drawing.Size(49, 19);
            this.txtS5F1Count.TabIndex = 18;
            this.txtS5F1Count.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // btnContS5F1
            // 
            this.btnContS5F1.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.btnContS5F1.Location = new System.Drawing.Point(8, 41);
            this.btnContS5F1.Name = "btnContS5F1";
            this.btnContS5F1.Size = new System.Drawing.Size(114, 23);
            this.btnContS5F1.TabIndex = 7;
            this.btnContS5F1.Text = "連続送信開始";
            this.btnContS5F1.Click += new System.EventHandler(this.btnContS5F1_Click);
            // 
            // label4
            // 
            this.label4.Font = new System.Drawing.Font("MS UI Gothic", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.label4.Location = new System.Drawing.Point(127, 49);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(60, 16);
            this.label4.TabIndex = 6;
            this.label4.Text = "復旧/発生";
            // 
            // cbOccurRecovery
            // 
            this.cbOccurRecovery.Items.AddRange(new object[] {
            "復旧(0)",
            "発生(1)"});
            this.cbOccurRecovery.Location = new System.Drawing.Point(187, 43);
            this.cbOccurRecovery.Name = "cbOccurRecovery";
            this.cbOccurRecovery.Size = new System.Drawing.Size(72, 20);
            this.cbOccurRecovery.TabIndex = 5;
            this.cbOccurRecovery.SelectedIndexChanged += new System.EventHandler(this.cbOccurRecovery_SelectedIndexChanged);
            // 
            // cbAlid
            // 
            this.cbAlid.Font = new System.Drawing.Font("ＭＳ 明朝", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.cbAlid.Items.AddRange(new object[] {
            "Off(0)",
            "On (1)"});
            this.cbAlid.Location = new System.Drawing.Point(160, 16);
            this.cbAlid.Name = "cbAlid";
            this.cbAlid.Size = new System.Drawing.Size(152, 20);
            this.cbAlid.TabIndex = 4;
            // 
            // label5
            // 
            this.label5.Location = new System.Drawing.Point(128, 16);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(32, 16);
            this.label5.TabIndex = 3;
            this.label5.Text = "alid";
            // 
            // btnNAlarm
            // 
            this.btnNAlarm.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.btnNAlarm.Location = new System.Drawing.Point(8, 16);
            this.btnNAlarm.Name = "btnNAlarm";
            this.btnNAlarm.Size = new System.Drawing.Size(114, 23);
            this.btnNAlarm.TabIndex = 0;
            this.btnNAlarm.Text = "ｱﾗｰﾑ通知(S5F1)";
            this.btnNAlarm.Click += new System.EventHandler(this.btnNAlarm_Click);
            // 
            // timer1
            // 
            this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
            // 
            // btnShowDgv
            // 
            this.btnShowDgv.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(192)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
            this.btnShowDgv.Location = new System.Drawing.Point(13, 380);
            this.btnShowDgv.Name = "btnShowDgv";
            this.btnShowDgv.Size = new System.Drawing.Size(104, 23);
            this.btnShowDgv.TabIndex = 101;
            this.btnShowDgv.Text = "情報一覧表";
            this.btnShowDgv.UseVisualStyleBackColor = false;
            this.btnShowDgv.Click += new System.EventHandler(this.btnShowDgv_Click);
            // 
            // formAL
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(340, 406);
            this.Controls.Add(this.btnShowDgv);
            this.Controls.Add(this.gbS5F1);
            this.Controls.Add(this.btnGetEnabled);
            this.Controls.Add(this.btnQuit);
            this.Controls.Add(this.btnGetList);
            this.Controls.Add(this.cbId);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.grbInfo);
            this.Name = "formAL";
            this.Text = "formAL";
            this.Load += new System.EventHandler(this.formAL_Load);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formAL_FormClosing);
            this.grbInfo.ResumeLayout(false);
            this.grbInfo.PerformLayout();
            this.gbS5F1.ResumeLayout(false);
            this.gbS5F1.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        internal System.Windows.Forms.Button btnCeOff;
        internal System.Windows.Forms.Button btnCeOn;
        internal System.Windows.Forms.Button btnAltx;
        internal System.Windows.Forms.Button btnAlcd;
        internal System.Windows.Forms.ComboBox cbOnOff;
        internal System.Windows.Forms.Button btnGetEnabled;
        internal System.Windows.Forms.Button btnSetEnable;
        internal System.Windows.Forms.Button btnName;
        internal System.Windows.Forms.Button btnQuit;
        internal System.Windows.Forms.Button btnGetList;
        internal System.Windows.Forms.ComboBox cbId;
        internal System.Windows.Forms.Label label1;

        internal System.Windows.Forms.Label label3;
        internal System.Windows.Forms.Label label2;
        internal System.Windows.Forms.ComboBox cbTarget;
        private System.Windows.Forms.GroupBox grbInfo;
        internal System.Windows.Forms.GroupBox gbS5F1;
        private System.Windows.Forms.TextBox txtS5F1Count;
        internal System.Windows.Forms.Button btnContS5F1;
        internal System.Windows.Forms.Label label4;

        internal System.Windows.Forms.ComboBox cbOccurRecovery;
        internal System.Windows.Forms.ComboBox cbAlid;
        internal System.Windows.Forms.Label label5;
        internal System.Windows.Forms.Button btnNAlarm;
        internal System.Windows.Forms.Label label7;
        internal System.Windows.Forms.ComboBox cbBlock;
        private System.Windows.Forms.Timer timer1;
        private System.Windows.Forms.TextBox txtAltx;
        private System.Windows.Forms.TextBox txtAlcd;
        internal System.Windows.Forms.Label label8;
        internal System.Windows.Forms.Label label6;
        internal System.Windows.Forms.Button btnShowDgv;
    }
}
