namespace PrinoRix {
	partial class formDgv {
		/// <summary>
		/// 必要なデザイナー変数です。
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		/// <summary>
		/// 使用中のリソースをすべてクリーンアップします。
		/// </summary>
		/// <param name="disposing">マネージ リソースを破棄する場合は true を指定し、その他の場合は false を指定します。</param>
		protected override void Dispose(bool disposing) {
			if (disposing && (components != null)) {
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Windows フォーム デザイナーで生成されたコード

		/// <summary>
		/// デザイナー サポートに必要なメソッドです。このメソッドの内容を
		/// コード エディターで変更しないでください。
		/// </summary>
		private void InitializeComponent() {
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(formDgv));
			this.dgv = new System.Windows.Forms.DataGridView();
			this.menuMain = new System.Windows.Forms.MenuStrip();
			this.menuFile = new System.Windows.Forms.ToolStripMenuItem();
			this.menuExit = new System.Windows.Forms.ToolStripMenuItem();
			this.menuView = new System.Windows.Forms.ToolStripMenuItem();
			this.mrenuRefresh = new System.Windows.Forms.ToolStripMenuItem();
			this.menuTimerOn = new System.Windows.Forms.ToolStripMenuItem();
			this.menuTimerOff = new System.Windows.Forms.ToolStripMenuItem();
			this.menuTimerInterval = new System.Windows.Forms.ToolStripMenuItem();
			this.menuHtml = new System.Windows.Forms.ToolStripMenuItem();
			this.timer1 = new System.Windows.Forms.Timer(this.components);
			((System.ComponentModel.ISupportInitialize)(this.dgv)).BeginInit();
			this.menuMain.SuspendLayout();
			this.SuspendLayout();
			// 
			// dgv
			// 
			this.dgv.AllowUserToAddRows = false;		// Windows shows no new row on a read-only grid; Mono does, and it took the last data row
			this.dgv.AllowUserToResizeRows = false;
			this.dgv.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.dgv.Location = new System.Drawing.Point(18, 16);
			this.dgv.Margin = new System.Windows.Forms.Padding(18, 16, 18, 16);
			this.dgv.Name = "dgv";
			this.dgv.ReadOnly = true;
			this.dgv.RowTemplate.Height = 21;
			this.dgv.Size = new System.Drawing.Size(185, 131);
			this.dgv.TabIndex = 17;
			// 
			// menuMain
			// 
			this.menuMain.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.menuFile,
            this.menuView,
            this.menuHtml});
			this.menuMain.Location = new System.Drawing.Point(0, 0);
			this.menuMain.Name = "menuMain";
			this.menuMain.Size = new System.Drawing.Size(292, 24);
			this.menuMain.TabIndex = 2;
			this.menuMain.Text = "menuStrip1";
			// 
			// menuFile
			// 
			this.menuFile.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.menuExit});
			this.menuFile.Name = "menuFile";
			this.menuFile.Size = new System.Drawing.Size(57, 20);
			this.menuFile.Text = "ﾌｧｲﾙ(&F)";
			// 
			// menuExit
			// 
			this.menuExit.Name = "menuExit";
			this.menuExit.Size = new System.Drawing.Size(113, 22);
			this.menuExit.Text = "終了(&X)";
			this.menuExit.Click += new System.EventHandler(this.menuExit_Click);
			// 
			// menuView
			// 
			this.menuView.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mrenuRefresh,
            this.menuTimerOn,
            this.menuTimerOff,
            this.menuTimerInterval});
			this.menuView.Name = "menuView";
			this.menuView.Size = new System.Drawing.Size(58, 20);
			this.menuView.Text = "表示(&V)";
			// 
			// mrenuRefresh
			// 
			this.mrenuRefresh.Name = "mrenuRefresh";
			this.mrenuRefresh.Size = new System.Drawing.Size(161, 22);
			this.mrenuRefresh.Text = "表示更新(&R)";
			this.mrenuRefresh.Click += new System.EventHandler(this.mrenuRefresh_Click);
			// 
			// menuTimerOn
			// 
			this.menuTimerOn.Name = "menuTimerOn";
			this.menuTimerOn.Size = new System.Drawing.Size(161, 22);
			this.menuTimerOn.Text = "周期更新On(&N)";
			this.menuTimerOn.Click += new System.EventHandler(this.menuTimerOn_Click);
			// 
			// menuTimerOff
			// 
			this.menuTimerOff.Name = "menuTimerOff";
			this.menuTimerOff.Size = new System.Drawing.Size(161, 22);
			this.menuTimerOff.Text = "周期更新Off(&F)";
			this.menuTimerOff.Click += new System.EventHandler(this.menuTimerOff_Click);
			// 
			// menuTimerInterval
			// 
			this.menuTimerInterval.Name = "menuTimerInterval";
			this.menuTimerInterval.Size = new System.Drawing.Size(161, 22);
			this.menuTimerInterval.Text = "周期時間設定(P)";
			this.menuTimerInterval.Click += new System.EventHandler(this.menuTimerInterval_Click);
			// 
			// menuHtml
			// 
			this.menuHtml.Name = "menuHtml";
			this.menuHtml.Size = new System.Drawing.Size(92, 20);
			this.menuHtml.Text = "HTML表示(&H)";
			this.menuHtml.Click += new System.EventHandler(this.menuHtml_Click);
			// 
			// timer1
			// 
			this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
			// 
			// formDgv
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(9F, 18F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.White;
			this.ClientSize = new System.Drawing.Size(243, 156);
			this.ControlBox = false;
			this.Controls.Add(this.dgv);
			this.Controls.Add(this.menuMain);
			this.Font = new System.Drawing.Font("MS UI Gothic", 12F);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.Location = new System.Drawing.Point(0, 550);
			this.MainMenuStrip = this.menuMain;
			this.Margin = new System.Windows.Forms.Padding(4);
			this.MaximizeBox = false;
			this.MaximumSize = new System.Drawing.Size(3000, 2000);
			this.MinimizeBox = false;
			this.Name = "formDgv";
			this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
			this.Text = "formDgv";
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formDgv_FormClosing);
			this.Load += new System.EventHandler(this.formDgv_Load);
			((System.ComponentModel.ISupportInitialize)(this.dgv)).EndInit();
			this.menuMain.ResumeLayout(false);
			this.menuMain.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		#endregion

		private System.Windows.Forms.DataGridView dgv;
		private System.Windows.Forms.MenuStrip menuMain;
		private System.Windows.Forms.ToolStripMenuItem menuFile;
		private System.Windows.Forms.ToolStripMenuItem menuExit;
		private System.Windows.Forms.ToolStripMenuItem menuView;
		private System.Windows.Forms.ToolStripMenuItem mrenuRefresh;
		private System.Windows.Forms.ToolStripMenuItem menuTimerOn;
		private System.Windows.Forms.Timer timer1;
		private System.Windows.Forms.ToolStripMenuItem menuTimerOff;
		private System.Windows.Forms.ToolStripMenuItem menuTimerInterval;
		private System.Windows.Forms.ToolStripMenuItem menuHtml;
	}
}
