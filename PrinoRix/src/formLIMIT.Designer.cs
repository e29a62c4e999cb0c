namespace PrinoRix
{
    partial class formLIMIT
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose( bool disposing )
        {
            if ( disposing && ( components != null ) )
            {
                components.Dispose();
            }
            base.Dispose( disposing );
        }

        private void InitializeComponent()
        {
            this.btnQuit = new System.Windows.Forms.Button();
            this.btnDeVLimit = new System.Windows.Forms.Button();
            this.btnGetVLimt = new System.Windows.Forms.Button();
            this.btnSetVLimit = new System.Windows.Forms.Button();
            this.cbId = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.grpSet = new System.Windows.Forms.GroupBox();
            this.cbCount = new System.Windows.Forms.ComboBox();
            this.label5 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.btnEnable = new System.Windows.Forms.Button();
            this.btnDisable = new System.Windows.Forms.Button();
            this.grpSet.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnQuit
            // 
            this.btnQuit.Location = new System.Drawing.Point( 218 , 249 );
            this.btnQuit.Name = "btnQuit";
            this.btnQuit.Size = new System.Drawing.Size( 64 , 23 );
            this.btnQuit.TabIndex = 101;
            this.btnQuit.Text = "閉じる";
            this.btnQuit.Click += new System.EventHandler( this.btnQuit_Click );
            // 
            // btnDeVLimit
            // 
            this.btnDeVLimit.Location = new System.Drawing.Point( 193 , 173 );
            this.btnDeVLimit.Name = "btnDeVLimit";
            this.btnDeVLimit.Size = new System.Drawing.Size( 89 , 23 );
            this.btnDeVLimit.TabIndex = 95;
            this.btnDeVLimit.Text = "ﾘﾐｯﾄ情報削除";
            this.btnDeVLimit.Click += new System.EventHandler( this.btnDeVLimit_Click );
            // 
            // btnGetVLimt
            // 
            this.btnGetVLimt.Location = new System.Drawing.Point( 101 , 173 );
            this.btnGetVLimt.Name = "btnGetVLimt";
            this.btnGetVLimt.Size = new System.Drawing.Size( 86 , 23 );
            this.btnGetVLimt.TabIndex = 94;
            this.btnGetVLimt.Text = "ﾘﾐｯﾄ情報取得";
            this.btnGetVLimt.Click += new System.EventHandler( this.btnGetVLimt_Click );
            // 
            // btnSetVLimit
            // 
            this.btnSetVLimit.Location = new System.Drawing.Point( 10 , 173 );
            this.btnSetVLimit.Name = "btnSetVLimit";
            this.btnSetVLimit.Size = new System.Drawing.Size( 85 , 23 );
            this.btnSetVLimit.TabIndex = 93;
            this.btnSetVLimit.Text = "ﾘﾐｯﾄ情報設定";
            this.btnSetVLimit.Click += new System.EventHandler( this.btnSetVLimit_Click );
            // 
            // cbId
            // 
            this.cbId.Location = new System.Drawing.Point( 64 , 7 );
            this.cbId.Name = "cbId";
            this.cbId.Size = new System.Drawing.Size( 168 , 20 );
            this.cbId.TabIndex = 78;
            this.cbId.Text = "comboBox1";
            this.cbId.SelectedIndexChanged += new System.EventHandler( this.cbId_SelectedIndexChanged );
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point( 8 , 7 );
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size( 48 , 16 );
            this.label1.TabIndex = 77;
            this.label1.Text = "VID選択";
            // 
            // grpSet
            // 
            this.grpSet.Controls.Add( this.cbCount );
            this.grpSet.Controls.Add( this.label5 );
            this.grpSet.Controls.Add( this.label4 );
            this.grpSet.Controls.Add( this.label3 );
            this.grpSet.Controls.Add( this.label2 );
            this.grpSet.Location = new System.Drawing.Point( 14 , 33 );
            this.grpSet.Name = "grpSet";
            this.grpSet.Size = new System.Drawing.Size( 263 , 134 );
            this.grpSet.TabIndex = 104;
            this.grpSet.TabStop = false;
            this.grpSet.Text = "設定";
            // 
            // cbCount
            // 
            this.cbCount.Items.AddRange( new object[] {
            "0",
            "1",
            "2",
            "3",
            "4",
            "5",
            "6",
            "7",
            "8",
            "9",
            "10"} );
            this.cbCount.Location = new System.Drawing.Point( 84 , 15 );
            this.cbCount.Name = "cbCount";
            this.cbCount.Size = new System.Drawing.Size( 51 , 20 );
            this.cbCount.TabIndex = 107;
            this.cbCount.Text = "comboBox1";
            // 
            // label5
            // 
            this.label5.Location = new System.Drawing.Point( 177 , 38 );
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size( 56 , 16 );
            this.label5.TabIndex = 97;
            this.label5.Text = "Upperdb";
            // 
            // label4
            // 
            this.label4.Location = new System.Drawing.Point( 89 , 38 );
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size( 56 , 16 );
            this.label4.TabIndex = 96;
            this.label4.Text = "Lowerdb";
            // 
            // label3
            // 
            this.label3.Location = new System.Drawing.Point( 25 , 38 );
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size( 56 , 16 );
            this.label3.TabIndex = 95;
            this.label3.Text = "LimitID";
            // 
            // label2
            // 
            this.label2.Location = new System.Drawing.Point( 27 , 18 );
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size( 56 , 20 );
            this.label2.TabIndex = 94;
            this.label2.Text = "設定ID数";
            // 
            // btnEnable
            // 
            this.btnEnable.Location = new System.Drawing.Point( 10 , 211 );
            this.btnEnable.Name = "btnEnable";
            this.btnEnable.Size = new System.Drawing.Size( 119 , 23 );
            this.btnEnable.TabIndex = 105;
            this.btnEnable.Text = "ﾘﾐｯﾄ監視開始";
            this.btnEnable.Click += new System.EventHandler( this.btnEnable_Click );
            // 
            // btnDisable
            // 
            this.btnDisable.Location = new System.Drawing.Point( 163 , 211 );
            this.btnDisable.Name = "btnDisable";
            this.btnDisable.Size = new System.Drawing.Size( 119 , 23 );
            this.btnDisable.TabIndex = 106;
            this.btnDisable.Text = "ﾘﾐｯﾄ監視停止";
            this.btnDisable.Click += new System.EventHandler( this.btnDisable_Click );
            // 
            // formLIMIT
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF( 6F , 12F );
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size( 294 , 274 );
            this.Controls.Add( this.btnDisable );
            this.Controls.Add( this.btnEnable );
            this.Controls.Add( this.grpSet );
            this.Controls.Add( this.btnQuit );
            this.Controls.Add( this.btnDeVLimit );
            this.Controls.Add( this.btnGetVLimt );
            this.Controls.Add( this.btnSetVLimit );
            this.Controls.Add( this.cbId );
            this.Controls.Add( this.label1 );
            this.Name = "formLIMIT";
            this.Text = "formLIMIT";
            this.Load += new System.EventHandler( this.formLIMIT_Load );
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler( this.formLIMIT_FormClosing );
            this.grpSet.ResumeLayout( false );
            this.ResumeLayout( false );

        }

        internal System.Windows.Forms.Button btnQuit;
        internal System.Windows.Forms.Button btnDeVLimit;
        internal System.Windows.Forms.Button btnGetVLimt;
        internal System.Windows.Forms.Button btnSetVLimit;
        internal System.Windows.Forms.ComboBox cbId;
        internal System.Windows.Forms.Label label1;
        private System.Windows.Forms.GroupBox grpSet;
        internal System.Windows.Forms.Label label5;
        internal System.Windows.Forms.Label label4;
        internal System.Windows.Forms.Label label3;
        internal System.Windows.Forms.Label label2;
        internal System.Windows.Forms.ComboBox cbCount;
        internal System.Windows.Forms.Button btnEnable;
        internal System.Windows.Forms.Button btnDisable;
    }
}
