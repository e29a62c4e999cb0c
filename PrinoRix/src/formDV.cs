/*
 * A Windows Forms test panel that drives a DshDV object from DshEngClass. On load it reads the
 * variable ID list into a combo box, and most button handlers first call get_id, which selects the
 * chosen ID on the shared dv_class before they read or write names, limits, values, array data or
 * linked-ID lists. Results go to the main window's log. Text values are converted to native
 * buffers by DshLib, and each buffer is released with FreeCoTaskMem once the engine call returns.
 * Closing the form flags any open formDgv table view, disposes dv_class and re-enables the main
 * window's button; a window message from the table view re-enables this form's own button.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.InteropServices;
using DshEngClass;

namespace PrinoRix
{
	/// <summary>
	/// formDV の概要の説明です。
	/// </summary>
	public class formDV : System.Windows.Forms.Form
	{
		internal System.Windows.Forms.Button btnGetAll;
		internal System.Windows.Forms.Button btnQuit;
		internal System.Windows.Forms.Button btnGetUnits;
		internal System.Windows.Forms.Button btnCheckVal;
		internal System.Windows.Forms.Button btnGetArraySize;
		internal System.Windows.Forms.Button btnGetMax;
		internal System.Windows.Forms.Button btnGetFormat;
		internal System.Windows.Forms.Button btnGetMin;
		internal System.Windows.Forms.Button btnGetName;
		internal System.Windows.Forms.Button btnGetNominal;
		internal System.Windows.Forms.Button btnGetVal;
		internal System.Windows.Forms.Button btnSetVal;
		internal System.Windows.Forms.Button btnGetList;
		/// <summary>
		/// Text typed here is converted using the selected variable's format by the set and check
		/// handlers, and refresh_val overwrites it whenever the selection changes.
		/// </summary>
		internal System.Windows.Forms.TextBox txtVal;
		internal System.Windows.Forms.Label label2;
		/// <summary>
		/// Items are added from name_list in order, so SelectedIndex indexes id_list and name_list
		/// directly.
		/// </summary>
		internal System.Windows.Forms.ComboBox cbId;
		internal System.Windows.Forms.Label label1;
		/// <summary>
		/// Capacity of id_list and name_list, passed to get_id_list as the maximum count.
		/// </summary>
		private const int MAX_ID = 10000;
		/// <summary>
		/// Returned by get_id when no usable ID is selected.
		/// </summary>
		public const UInt32 UNDEFID = 0xFFFFFFFF;
		/// <summary>
		/// Parallel arrays: entry i of each describes the same variable, and only the first
		/// id_count entries are meaningful after get_id_list.
		/// </summary>
		UInt32[] id_list = new UInt32[MAX_ID];
		string [] name_list = new string[MAX_ID];
		/// <summary>
		/// Set from Owner in formDV_Load and used to place the window and to reach the main
		/// window's button on close.
		/// </summary>
		formMain fm;
		int id_count = 0;
		/// <summary>
		/// A single engine object shared by all handlers; its current ID is whichever one set_id
		/// was last called with.
		/// </summary>
		DshEngClass.DshDV dv_class;
		/// <summary>
		/// Non-null while a table view opened from this form is showing; WndProc sets it back to
		/// null when that view reports it closed.
		/// </summary>
		formDgv f_dgv;
		internal System.Windows.Forms.Button btnShowDgv;
		internal System.Windows.Forms.Button btnChangeSize;
		internal System.Windows.Forms.Button btnSetArrayVal;
		internal System.Windows.Forms.Button btnGetArrayVal;
		internal System.Windows.Forms.Button btnChangeSizeZero;
		/// <summary>
		/// Length of the three test-pattern arrays, and the largest array size btnSetArrayVal can
		/// fill.
		/// </summary>
		private const int MAX_ARRAY_SIZE = 256;
		/// <summary>
		/// Only btnChangeSize_Click changes this, setting it to 100 before passing it to
		/// resize_array.
		/// </summary>
		int new_asize = MAX_ARRAY_SIZE;
		/// <summary>
		/// The three test arrays are refilled by the setup methods on every array-set click, so
		/// earlier contents never carry over.
		/// </summary>
		int[] int4_list = new int[MAX_ARRAY_SIZE];
		short[] int2_list = new short[MAX_ARRAY_SIZE];
		byte[] int1_list = new byte[MAX_ARRAY_SIZE];
		internal System.Windows.Forms.Button btnVidListSizeZero;
		internal System.Windows.Forms.Button btnSetListOne;
		internal System.Windows.Forms.Button btnSetListAll;
		internal System.Windows.Forms.Button btnVidListSize;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.TextBox txtListSize;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.TextBox txtVidCount;
		/// <summary>
		/// Starts at 8, matching the initial text of txtListSize, and is overwritten by the
		/// list-size handlers.
		/// </summary>
		int max_list_size = 8;
		/// <summary>
		/// Fixed 8 linked IDs filled by setup_vid_list. max_list_size only records the last size
		/// requested.
		/// </summary>
		UInt32[] list_vid = new UInt32[8];
		/// <summary>
		/// 必要なデザイナ変数です。
		/// </summary>
		private System.ComponentModel.Container components = null;

		public formDV()
		{
			//
			// Windows フォーム デザイナ サポートに必要です
			//
			InitializeComponent();
		}
		/// <summary>
		/// 使用されているリソースに後処理を実行します。
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Only the designer container is disposed here; dv_class is disposed in
			// formDV_FormClosing.
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows フォーム デザイナで生成されたコード
		/// <summary>
		/// デザイナ サポートに必要なメソッドです。
		/// このメソッドの内容をコード エディタで変更しないでください。
		/// </summary>
		private void InitializeComponent()
		{
                this.btnGetAll = new System.Windows.Forms.Button();
                this.btnQuit = new System.Windows.Forms.Button();
                this.btnGetUnits = new System.Windows.Forms.Button();
                this.btnCheckVal = new System.Windows.Forms.Button();
                this.btnGetArraySize = new System.Windows.Forms.Button();
                this.btnGetMax = new System.Windows.Forms.Button();
                this.btnGetFormat = new System.Windows.Forms.Button();
                this.btnGetMin = new System.Windows.Forms.Button();
                this.btnGetName = new System.Windows.Forms.Button();
                this.btnGetNominal = new System.Windows.Forms.Button();
                this.btnGetVal = new System.Windows.Forms.Button();
                this.btnSetVal = new System.Windows.Forms.Button();
                this.btnGetList = new System.Windows.Forms.Button();
                this.txtVal = new System.Windows.Forms.TextBox();
                this.label2 = new System.Windows.Forms.Label();
                this.cbId = new System.Windows.Forms.ComboBox();
                this.label1 = new System.Windows.Forms.Label();
                this.btnShowDgv = new System.Windows.Forms.Button();
                this.btnChangeSize = new System.Windows.Forms.Button();
                this.btnSetArrayVal = new System.Windows.Forms.Button();
                this.btnGetArrayVal = new System.Windows.Forms.Button();
                this.btnChangeSizeZero = new System.Windows.Forms.Button();
                this.btnVidListSizeZero = new System.Windows.Forms.Button();
                this.btnSetListOne = new System.Windows.Forms.Button();
                this.btnSetListAll = new System.Windows.Forms.Button();
                this.btnVidListSize = new System.Windows.Forms.Button();
                this.label4 = new System.Windows.Forms.Label();
                this.txtListSize = new System.Windows.Forms.TextBox();
                this.label3 = new System.Windows.Forms.Label();
                this.txtVidCount = new System.Windows.Forms.TextBox();
                this.SuspendLayout();
                // 
                // btnGetAll
                // 
                this.btnGetAll.Location = new System.Drawing.Point(128, 71);
                this.btnGetAll.Name = "btnGetAll";
                this.btnGetAll.Size = new System.Drawing.Size(104, 24);
                this.btnGetAll.TabIndex = 67;
                this.btnGetAll.Text = "ID全情報取得";
                this.btnGetAll.Click += new System.EventHandler(this.btnGetAll_Click);
                // 
                // btnQuit
                // 
                this.btnQuit.Location = new System.Drawing.Point(179, 443);
                this.btnQuit.Name = "btnQuit";
                this.btnQuit.Size = new System.Drawing.Size(51, 23);
                this.btnQuit.TabIndex = 66;
                this.btnQuit.Text = "閉じる";
                this.btnQuit.Click += new System.EventHandler(this.btnQuit_Click);
                // 
                // btnGetUnits
                // 
                this.btnGetUnits.Location = new System.Drawing.Point(128, 239);
                this.btnGetUnits.Name = "btnGetUnits";
                this.btnGetUnits.Size = new System.Drawing.Size(104, 23);
                this.btnGetUnits.TabIndex = 65;
                this.btnGetUnits.Text = "物理単位名取得";
                this.btnGetUnits.Click += new System.EventHandler(this.btnGetUnits_Click);
                // 
                // btnCheckVal
                // 
                this.btnCheckVal.Location = new System.Drawing.Point(8, 239);
                this.btnCheckVal.Name = "btnCheckVal";
                this.btnCheckVal.Size = new System.Drawing.Size(104, 23);
                this.btnCheckVal.TabIndex = 64;
                this.btnCheckVal.Text = "値の妥当性ﾁｪｯｸ";
                this.btnCheckVal.Click += new System.EventHandler(this.btnCheckVal_Click);
                // 
                // btnGetArraySize
                // 
                this.btnGetArraySize.Location = new System.Drawing.Point(128, 207);
                this.btnGetArraySize.Name = "btnGetArraySize";
                this.btnGetArraySize.Size = new System.Drawing.Size(104, 23);
                this.btnGetArraySize.TabIndex = 63;
                this.btnGetArraySize.Text = "配列ｻｲｽﾞ取得";
                this.btnGetArraySize.Click += new System.EventHandler(this.btnGetArraySize_Click);
                // 
                // btnGetMax
                // 
                this.btnGetMax.Location = new System.Drawing.Point(8, 207);
                this.btnGetMax.Name = "btnGetMax";
                this.btnGetMax.Size = new System.Drawing.Size(104, 23);
                this.btnGetMax.TabIndex = 62;
                this.btnGetMax.Text = "最大値取得";
                this.btnGetMax.Click += new System.EventHandler(this.btnGetMax_Click);
                // 
                // btnGetFormat
                // 
                this.btnGetFormat.Location = new System.Drawing.Point(128, 175);
                this.btnGetFormat.Name = "btnGetFormat";
                this.btnGetFormat.Size = new System.Drawing.Size(104, 23);
                this.btnGetFormat.TabIndex = 61;
                this.btnGetFormat.Text = "ﾃﾞｰﾀﾌｫｰﾏｯﾄ取得";
                this.btnGetFormat.Click += new System.EventHandler(this.btnGetFormat_Click);
                // 
                // btnGetMin
                // 
                this.btnGetMin.Location = new System.Drawing.Point(8, 175);
                this.btnGetMin.Name = "btnGetMin";
                this.btnGetMin.Size = new System.Drawing.Size(104, 23);
                this.btnGetMin.TabIndex = 60;
                this.btnGetMin.Text = "最小値取得";
                this.btnGetMin.Click += new System.EventHandler(this.btnGetMin_Click);
                // 
                // btnGetName
                // 
                this.btnGetName.Location = new System.Drawing.Point(128, 143);
                this.btnGetName.Name = "btnGetName";
                this.btnGetName.Size = new System.Drawing.Size(104, 23);
                this.btnGetName.TabIndex = 59;
                this.btnGetName.Text = "変数名取得";
                this.btnGetName.Click += new System.EventHandler(this.btnGetName_Click);
                // 
                // btnGetNominal
                // 
                this.btnGetNominal.Location = new System.Drawing.Point(8, 143);
                this.btnGetNominal.Name = "btnGetNominal";
                this.btnGetNominal.Size = new System.Drawing.Size(104, 23);
                this.btnGetNominal.TabIndex = 58;
                this.btnGetNominal.Text = "ﾃﾞﾌｫﾙﾄ値取得";
                this.btnGetNominal.Click += new System.EventHandler(this.btnGetNominal_Click);
                // 
                // btnGetVal
                // 
                this.btnGetVal.Location = new System.Drawing.Point(128, 111);
                this.btnGetVal.Name = "btnGetVal";
                this.btnGetVal.Size = new System.Drawing.Size(104, 23);
                this.btnGetVal.TabIndex = 57;
                this.btnGetVal.Text = "変数値取得";
                this.btnGetVal.Click += new System.EventHandler(this.btnGetVal_Click);
                // 
                // btnSetVal
                // 
                this.btnSetVal.Location = new System.Drawing.Point(8, 111);
                this.btnSetVal.Name = "btnSetVal";
                this.btnSetVal.Size = new System.Drawing.Size(104, 23);
                this.btnSetVal.TabIndex = 56;
                this.btnSetVal.Text = "変数値設定";
                this.btnSetVal.Click += new System.EventHandler(this.btnSetVal_Click);
                // 
                // btnGetList
                // 
                this.btnGetList.Location = new System.Drawing.Point(8, 71);
                this.btnGetList.Name = "btnGetList";
                this.btnGetList.Size = new System.Drawing.Size(104, 23);
                this.btnGetList.TabIndex = 55;
                this.btnGetList.Text = "IDリスト表示";
                this.btnGetList.Click += new System.EventHandler(this.btnGetList_Click);
                // 
                // txtVal
                // 
                this.txtVal.Location = new System.Drawing.Point(64, 39);
                this.txtVal.Name = "txtVal";
                this.txtVal.Size = new System.Drawing.Size(168, 19);
                this.txtVal.TabIndex = 54;
                // 
                // label2
                // 
                this.label2.Location = new System.Drawing.Point(8, 39);
                this.label2.Name = "label2";
                this.label2.Size = new System.Drawing.Size(48, 16);
                this.label2.TabIndex = 53;
                this.label2.Text = "値入力";
                // 
                // cbId
                // 
                this.cbId.Location = new System.Drawing.Point(64, 7);
                this.cbId.Name = "cbId";
                this.cbId.Size = new System.Drawing.Size(168, 20);
                this.cbId.TabIndex = 52;
                this.cbId.Text = "comboBox1";
                this.cbId.SelectedIndexChanged += new System.EventHandler(this.cbId_SelectedIndexChanged);
                // 
                // label1
                // 
                this.label1.Location = new System.Drawing.Point(8, 7);
                this.label1.Name = "label1";
                this.label1.Size = new System.Drawing.Size(56, 16);
                this.label1.TabIndex = 51;
                this.label1.Text = "DVID選択";
                // 
                // btnShowDgv
                // 
                this.btnShowDgv.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(192)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
                this.btnShowDgv.Location = new System.Drawing.Point(8, 443);
                this.btnShowDgv.Name = "btnShowDgv";
                this.btnShowDgv.Size = new System.Drawing.Size(104, 23);
                this.btnShowDgv.TabIndex = 69;
                this.btnShowDgv.Text = "情報一覧表";
                this.btnShowDgv.UseVisualStyleBackColor = false;
                this.btnShowDgv.Click += new System.EventHandler(this.btnShowDgv_Click);
                // 
                // btnChangeSize
                // 
                this.btnChangeSize.Location = new System.Drawing.Point(8, 308);
                this.btnChangeSize.Name = "btnChangeSize";
                this.btnChangeSize.Size = new System.Drawing.Size(104, 23);
                this.btnChangeSize.TabIndex = 75;
                this.btnChangeSize.Text = "配列ｻｲｽﾞ変更";
                this.btnChangeSize.Click += new System.EventHandler(this.btnChangeSize_Click);
                // 
                // btnSetArrayVal
                // 
                this.btnSetArrayVal.Location = new System.Drawing.Point(128, 279);
                this.btnSetArrayVal.Name = "btnSetArrayVal";
                this.btnSetArrayVal.Size = new System.Drawing.Size(104, 23);
                this.btnSetArrayVal.TabIndex = 74;
                this.btnSetArrayVal.Text = "配列ﾃﾞｰﾀ設定";
                this.btnSetArrayVal.Click += new System.EventHandler(this.btnSetArrayVal_Click);
                // 
                // btnGetArrayVal
                // 
                this.btnGetArrayVal.Location = new System.Drawing.Point(8, 279);
                this.btnGetArrayVal.Name = "btnGetArrayVal";
                this.btnGetArrayVal.Size = new System.Drawing.Size(104, 23);
                this.btnGetArrayVal.TabIndex = 73;
                this.btnGetArrayVal.Text = "配列ﾃﾞｰﾀ取得";
                this.btnGetArrayVal.Click += new System.EventHandler(this.btnGetArrayVal_Click);
                // 
                // btnChangeSizeZero
                // 
                this.btnChangeSizeZero.Location = new System.Drawing.Point(128, 308);
                this.btnChangeSizeZero.Name = "btnChangeSizeZero";
                this.btnChangeSizeZero.Size = new System.Drawing.Size(104, 23);
                this.btnChangeSizeZero.TabIndex = 76;
                this.btnChangeSizeZero.Text = "配列ｻｲｽﾞ=0";
                this.btnChangeSizeZero.Click += new System.EventHandler(this.btnChangeSizeZero_Click);
                // 
                // btnVidListSizeZero
                // 
                this.btnVidListSizeZero.Location = new System.Drawing.Point(128, 376);
                this.btnVidListSizeZero.Name = "btnVidListSizeZero";
                this.btnVidListSizeZero.Size = new System.Drawing.Size(104, 23);
                this.btnVidListSizeZero.TabIndex = 83;
                this.btnVidListSizeZero.Text = "Listｻｲｽﾞ 0";
                this.btnVidListSizeZero.Click += new System.EventHandler(this.btnVidListSizeZero_Click);
                // 
                // btnSetListOne
                // 
                this.btnSetListOne.Location = new System.Drawing.Point(8, 405);
                this.btnSetListOne.Name = "btnSetListOne";
                this.btnSetListOne.Size = new System.Drawing.Size(104, 23);
                this.btnSetListOne.TabIndex = 82;
                this.btnSetListOne.Text = "List vid1個設定";
                this.btnSetListOne.Click += new System.EventHandler(this.btnSetListOne_Click);
                // 
                // btnSetListAll
                // 
                this.btnSetListAll.Location = new System.Drawing.Point(128, 405);
                this.btnSetListAll.Name = "btnSetListAll";
                this.btnSetListAll.Size = new System.Drawing.Size(104, 23);
                this.btnSetListAll.TabIndex = 81;
                this.btnSetListAll.Text = "List 全vid設定";
                this.btnSetListAll.Click += new System.EventHandler(this.btnSetListAll_Click);
                // 
                // btnVidListSize
                // 
                this.btnVidListSize.Location = new System.Drawing.Point(8, 376);
                this.btnVidListSize.Name = "btnVidListSize";
                this.btnVidListSize.Size = new System.Drawing.Size(104, 23);
                this.btnVidListSize.TabIndex = 80;
                this.btnVidListSize.Text = "Listｻｲｽﾞ変更";
                this.btnVidListSize.Click += new System.EventHandler(this.btnVidListSize_Click);
                // 
                // label4
                // 
                this.label4.AutoSize = true;
                this.label4.Font = new System.Drawing.Font("MS UI Gothic", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
                this.label4.Location = new System.Drawing.Point(66, 343);
                this.label4.Name = "label4";
                this.label4.Size = new System.Drawing.Size(46, 11);
                this.label4.TabIndex = 87;
                this.label4.Text = "ﾘｽﾄｻｲｽﾞ";
                // 
                // txtListSize
                // 
                this.txtListSize.Location = new System.Drawing.Point(69, 357);
                this.txtListSize.Name = "txtListSize";
                this.txtListSize.Size = new System.Drawing.Size(28, 19);
                this.txtListSize.TabIndex = 86;
                this.txtListSize.Text = "8";
                this.txtListSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
                // 
                // label3
                // 
                this.label3.AutoSize = true;
                this.label3.Font = new System.Drawing.Font("MS UI Gothic", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
                this.label3.Location = new System.Drawing.Point(125, 343);
                this.label3.Name = "label3";
                this.label3.Size = new System.Drawing.Size(33, 11);
                this.label3.TabIndex = 85;
                this.label3.Text = "VID数";
                // 
                // txtVidCount
                // 
                this.txtVidCount.Location = new System.Drawing.Point(128, 357);
                this.txtVidCount.Name = "txtVidCount";
                this.txtVidCount.Size = new System.Drawing.Size(28, 19);
                this.txtVidCount.TabIndex = 84;
                this.txtVidCount.Text = "8";
                this.txtVidCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
                // 
                // formDV
                // 
                this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
                this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
                this.ClientSize = new System.Drawing.Size(242, 468);
                this.Controls.Add(this.label4);
                this.Controls.Add(this.txtListSize);
                this.Controls.Add(this.label3);
                this.Controls.Add(this.txtVidCount);
                this.Controls.Add(this.btnVidListSizeZero);
                this.Controls.Add(this.btnSetListOne);
                this.Controls.Add(this.btnSetListAll);
                this.Controls.Add(this.btnVidListSize);
                this.Controls.Add(this.btnChangeSizeZero);
                this.Controls.Add(this.btnChangeSize);
                this.Controls.Add(this.btnSetArrayVal);
                this.Controls.Add(this.btnGetArrayVal);
                this.Controls.Add(this.btnShowDgv);
                this.Controls.Add(this.btnGetAll);
                this.Controls.Add(this.btnQuit);
                this.Controls.Add(this.btnGetUnits);
                this.Controls.Add(this.btnCheckVal);
                this.Controls.Add(this.btnGetArraySize);
                this.Controls.Add(this.btnGetMax);
                this.Controls.Add(this.btnGetFormat);
                this.Controls.Add(this.btnGetMin);
                this.Controls.Add(this.btnGetName);
                this.Controls.Add(this.btnGetNominal);
                this.Controls.Add(this.btnGetVal);
                this.Controls.Add(this.btnSetVal);
                this.Controls.Add(this.btnGetList);
                this.Controls.Add(this.txtVal);
                this.Controls.Add(this.label2);
                this.Controls.Add(this.cbId);
                this.Controls.Add(this.label1);
                this.Name = "formDV";
                this.Text = "formDV";
                this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formDV_FormClosing);
                this.Load += new System.EventHandler(this.formDV_Load);

                this.ResumeLayout(false);
                this.PerformLayout();

		}
		#endregion

		private void formDV_Load(object sender, System.EventArgs e)
		{
			// Owner must be the formMain. The window opens at the top of the screen, against the
			// right edge of the main window.
			fm = (PrinoRix.formMain)Owner;
			this.Top = 0;
			this.Left = fm.Left + fm.Width;
			dv_class = new DshDV();
			// get_id_list fills both arrays and returns how many entries it wrote, with MAX_ID as
			// the upper bound on that count.
			id_count = dv_class.get_id_list(id_list, name_list, MAX_ID);
			cbId.Items.Clear();
			if(id_count > 0)
			{
				for(int i = 0; i < id_count; i++)
				{
					cbId.Items.Add(name_list[i]);
				}
				// Setting the index from -1 to 0 raises SelectedIndexChanged, so refresh_val also
				// runs through cbId_SelectedIndexChanged before the direct call below.
				cbId.SelectedIndex = 0;
			}
			// With no IDs the combo box has no selection, so get_id only logs "invalid" and the
			// value box is left as it is.
			refresh_val();
		}

		private void formDV_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
		{
			// The table view is flagged before dv_class is disposed. The main window's button is
			// then re-enabled and this form's slot is cleared.
			post_closing();
			dv_class.Dispose();
			fm.btnDv.Enabled = true;
			// Clears this form's slot so the main window can open a new instance.
			class_form_info.reset_form_info(class_form_info.FX_DV);
		}

		private void btnQuit_Click(object sender, System.EventArgs e)
		{
			this.Close();
		}

		// ==================

		private void OutLog(string str)
		{
			// Every message gets a trailing newline, so entries that already end in one (as in
			// btnGetList_Click) produce an extra line break.
			formMain.fm.OutLog(str+"\n");
		}

		/// <summary>
		/// Returns the selected ID, or UNDEFID in two cases: nothing is selected, or the engine
		/// marks the selected ID invalid. When nothing is selected, set_id is not called, so
		/// dv_class keeps whatever ID was set before.
		/// </summary>
		private UInt32 get_id()
		{
			if(cbId.SelectedIndex < 0)
			{
				OutLog("!! dvid invalid");
				return(UNDEFID);
			}
			// Selecting the ID on dv_class is a side effect that every handler relies on before
			// reading dv_class.valid or any property.
			UInt32 id = id_list[cbId.SelectedIndex];
			dv_class.set_id(id);
			if(dv_class.valid == false)
			{
				OutLog("!! dvid invalid");
				return(UNDEFID);
			}
			OutLog("** dvid = "+id.ToString()+" "+name_list[cbId.SelectedIndex]);
			return(id);
		}

		private void btnGetList_Click(object sender, System.EventArgs e)
		{
			int i;
			OutLog("----- DVID List -----");
			// Logs the current ID before the list is read again into id_list and name_list.
			get_id();
			// The combo box is not rebuilt here, so its items keep the names loaded in formDV_Load
			// while id_list and name_list take the new list.
			id_count = dv_class.get_id_list(id_list, name_list, MAX_ID);
			for(i = 0; i < id_count; i++)
			{
				OutLog(
					"   "
					+DshLib.LeftPad(i.ToString(), 3)
					+". = "
					+DshLib.LeftPad(id_list[i].ToString(), 5)
					+" "+name_list[i]
					+"\n");
			}
		}

		private void btnGetAll_Click(object sender, System.EventArgs e)
		{
			get_id();
			// Runs whether or not get_id succeeded and hands dv_class to disp_v_info to log all of
			// its properties.
			disp_v_info.disp_DshDV(ref dv_class);
		}

		private void btnGetName_Click(object sender, System.EventArgs e)
		{
			get_id();
			if(dv_class.valid == false)
			{
				return;
			}
			OutLog("    vname = "+dv_class.name);
		}

		private void btnSetVal_Click(object sender, System.EventArgs e)
		{
			get_id();
			if(dv_class.valid == false)
			{
				return;
			}
			string s;
			IntPtr v_ptr;
			s = txtVal.Text;
			// The text is converted to the variable's format and then back, so the log shows the
			// value as the engine receives it.
			v_ptr = DshLib.StringToFormatData(s, dv_class.format);
			s = DshLib.ptr_to_string(v_ptr, dv_class.format);
			OutLog("   val="+s);
			// A negative result from set_value means the engine rejected the value.
			if(dv_class.set_value(v_ptr) < 0)
			{
				OutLog("  !! set error");
			}
			else
			{
				OutLog("  set OK");
			}
			// The buffer from StringToFormatData is released here with FreeCoTaskMem, after
			// set_value has used it.
			Marshal.FreeCoTaskMem(v_ptr);
		}

		/// <summary>
		/// Logs the value twice: first through the generic pointer and ptr_to_string, then through
		/// the typed get_value overload in get_value_by_format, so the two paths can be compared.
		/// </summary>
		private void btnGetVal_Click(object sender, System.EventArgs e)
		{
			get_id();
			if(dv_class.valid == false)
			{
				return;
			}
			string s;
			s = DshLib.ptr_to_string(dv_class.value, dv_class.format);
			OutLog("    value   = "+s);
			if(dv_class.list_vcount > 0)
			{
				OutLog("      - LIST items - v count = "+dv_class.list_vcount);
				// Logs the linked IDs held by an L variable, using the count and list that the
				// engine reports.
				disp_v_info.disp_linked_var(
					dv_class.list_vcount,
					dv_class.list_vid_list,
					0);
			}
			get_value_by_format();
		}

		/// <summary>
		/// Chooses the get_value overload whose out type matches the variable's format, and stores
		/// a short format label and the value's text for a single log line. For example, an I2
		/// variable reading -5 logs "I2", padded to 10 characters, followed by "value = -5".
		/// </summary>
		private void get_value_by_format()
		{
			int sts;
			Byte val_U1 = 0;
			SByte val_I1 = 0;
			UInt16 val_U2 = 0;
			Int16 val_I2 = 0;
			UInt32 val_U4 = 0;
			Int32 val_I4 = 0;
			UInt64 val_U8 = 0;
			Int64 val_I8 = 0;
			float val_F4 = 0;
			double val_F8 = 0;
			bool val_B = false;
			string data_format_name = "";
			string data_value_str = "";

			OutLog("==== get_value() method ====");
			sts = 0;
			// Only formats listed in the switch are read; any other format falls to default
			// without calling get_value.
			switch(dv_class.format)
			{
				case DshLib.DSJD_STRING:	// ASCII string
					data_format_name = "A";
					sts = dv_class.get_value(out data_value_str);
					break;
				case DshLib.DSJD_U1:	// UNSIGNED 1-byte int
					data_format_name = "U1";
					sts = dv_class.get_value(out val_U1);
					data_value_str = val_U1.ToString();
					break;
				case DshLib.DSJD_I1:	// SIGNED 1-byte int
					data_format_name = "I1";
					sts = dv_class.get_value(out val_I1);
					data_value_str = val_I1.ToString();
					break;
				case DshLib.DSJD_U2:	// UNSIGNED 2-byte int
					data_format_name = "U2";
					sts = dv_class.get_value(out val_U2);
					data_value_str = val_U2.ToString();
					break;
				case DshLib.DSJD_I2:	// SIGNED 2-byte int
					data_format_name = "I2";
					sts = dv_class.get_value(out val_I2);
					data_value_str = val_I2.ToString();
					break;
				case DshLib.DSJD_U4:	// UNSIGNED 4-byte int
					data_format_name = "U4";
					sts = dv_class.get_value(out val_U4);
					data_value_str = val_U4.ToString();
					break;
				case DshLib.DSJD_I4:	// SIGNED	4-byte int
					data_format_name = "I4";
					sts = dv_class.get_value(out val_I4);
					data_value_str = val_I4.ToString();
					break;
				case DshLib.DSJD_U8:	// UNSIGNED 8-byte int
					data_format_name = "U8";
					sts = dv_class.get_value(out val_U8);
					data_value_str = val_U8.ToString();
					break;
				case DshLib.DSJD_I8:	// SIGNED	8-byte int
					data_format_name = "I8";
					sts = dv_class.get_value(out val_I8);
					data_value_str = val_I8.ToString();
					break;
				case DshLib.DSJD_F4:	// 4 byte float
					data_format_name = "F4";
					sts = dv_class.get_value(out val_F4);
					data_value_str = val_F4.ToString();
					break;
				case DshLib.DSJD_F8:	// 8 byte float
					data_format_name = "F8";
					sts = dv_class.get_value(out val_F8);
					data_value_str = val_F8.ToString();
					break;
				case DshLib.DSJD_BYTE:	// BINARY
					data_format_name = "B";
					// B is read as a single unsigned byte, the same way as U1.
					sts = dv_class.get_value(out val_U1);
					data_value_str = val_U1.ToString();
					break;
				case DshLib.DSJD_BOOLEAN:	// BOOLEAN
					data_format_name = "BOOLEAN";
					sts = dv_class.get_value(out val_B);
					data_value_str = val_B.ToString();
					break;
				case DshLib.DSJD_LONG:	// LIST,
					data_format_name = "L";
					// L is read into a 4-byte signed int.
					sts = dv_class.get_value(out val_I4);
					data_value_str = val_I4.ToString();
					break;
				default:
					break;
			}
			// A negative status is an error, zero means no value is stored, and a positive status
			// means the value was read. Unknown formats leave sts at 0 and report "value not set".
			if(sts < 0)
			{
				OutLog(" !! ID or format error ");
				return;
			}
			else if (sts == 0)
			{
				OutLog(" >> value not set");
				return;
			}
			OutLog("    "+data_format_name.PadRight(10)+"value = "+data_value_str);
		}

		/// <summary>
		/// Passes get_id's result back to set_id, so after a failed get_id the ID set is UNDEFID
		/// and valid is checked against that.
		/// </summary>
		private void btnGetNominal_Click(object sender, System.EventArgs e)
		{
			UInt32 id = get_id();
			dv_class.set_id(id);
			if(dv_class.valid == false)
			{
				return;
			}
			string s;
			s = DshLib.ptr_to_string(dv_class.nominal, dv_class.format);
			OutLog("    nominal = "+s);
		}

		private void btnGetMin_Click(object sender, System.EventArgs e)
		{
			get_id();
			if(dv_class.valid == false)
			{
				return;
			}
			string s;
			s = DshLib.ptr_to_string(dv_class.min_value, dv_class.format);
			OutLog("    min     = "+s);
		}

		private void btnGetMax_Click(object sender, System.EventArgs e)
		{
			get_id();
			if(dv_class.valid == false)
			{
				return;
			}
			string s;
			s = DshLib.ptr_to_string(dv_class.max_value, dv_class.format);
			OutLog("    max     = "+s);
		}

		private void btnGetFormat_Click(object sender, System.EventArgs e)
		{
			// Same pattern as btnGetNominal_Click: the returned ID, possibly UNDEFID, is set again
			// before valid is checked.
			UInt32 id = get_id();
			dv_class.set_id(id);
			if(dv_class.valid == false)
			{
				return;
			}
			OutLog("    vname = "+dv_class.name);
			// HSMS.get_ic_name turns the numeric format code into its item-code name for the log.
			OutLog("    fmt   = "+HSMS.get_ic_name(dv_class.format));
		}

		private void btnGetArraySize_Click(object sender, System.EventArgs e)
		{
			get_id();
			if(dv_class.valid == false)
			{
				return;
			}
			OutLog("    size    = "+dv_class.size);
		}

		/// <summary>
		/// Converts the text exactly as btnSetVal_Click does, but only asks the engine to check the
		/// range; the stored value is not changed.
		/// </summary>
		private void btnCheckVal_Click(object sender, System.EventArgs e)
		{
			get_id();
			if(dv_class.valid == false)
			{
				return;
			}
			string s;
			IntPtr v_ptr;
			s = txtVal.Text;
			v_ptr = DshLib.StringToFormatData(s, dv_class.format);
			int sts;
			sts = dv_class.check_value(v_ptr);
			// Status 0 is in range, -2 is below min and -3 is above max. Every other status is
			// reported as an ID error.
			if(sts == 0)
			{
				OutLog("        min >= val <= max");
			}
			else if(sts == -2)
			{
				OutLog("        min < val");
			}
			else if(sts == -3)
			{
				OutLog("        val > max");
			}
			else
			{
				OutLog("  !! id error");
			}
			Marshal.FreeCoTaskMem(v_ptr);
		}

		private void btnGetUnits_Click(object sender, System.EventArgs e)
		{
			get_id();
			if(dv_class.valid == false)
			{
				return;
			}
			OutLog("    units = "+dv_class.units);
		}

		private void cbId_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			refresh_val();
		}

		private void refresh_val()
		{
			UInt32 id = get_id();
			// A failed lookup leaves txtVal unchanged, so the box can still show text from an
			// earlier ID.
			if(id == UNDEFID)
			{
				return;
			}
			// Shows the current value of the newly selected ID, in its own format, in the input
			// box.
			txtVal.Text = DshLib.ptr_to_string(dv_class.value, dv_class.format);
		}

		/// <summary>
		/// The button stays disabled while the view is open, so this form opens at most one formDgv
		/// at a time; WndProc re-enables it when the view reports it closed.
		/// </summary>
		private void btnShowDgv_Click(object sender, System.EventArgs e)
		{
			f_dgv = new formDgv();
			// f_caller gives the table view a reference back to this form.
			f_dgv.f_caller = this;
			f_dgv.set_XDGV(formDgv.XDGV_DV);
			btnShowDgv.Enabled = false;
			f_dgv.Show();
		}

		private void post_closing()
		{
			if(f_dgv != null)
			{
				// Asks the open table view to close with this form.
				f_dgv.close_flag = 1;
			}
		}

		[System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name="FullTrust")]
		protected override void WndProc(ref System.Windows.Forms.Message m)
		{
			// WM_DGV_CLOSED marks the table view as gone: the button is re-enabled and the
			// reference dropped, so post_closing no longer flags it.
			if(m.Msg == formDgv.WM_DGV_CLOSED)
			{
				btnShowDgv.Enabled = true;
				f_dgv = null;
			}
			// Every message, including WM_DGV_CLOSED, is still passed to the base handler.
			base.WndProc (ref m);
		}

 		private void btnGetArrayVal_Click(object sender, System.EventArgs e)
		{
			get_id();
			if(dv_class.valid == false)
			{
				return;
			}
			// The variable must be valid before the raw array read; the L and A exclusions are
			// applied inside get_array_value_by_format.
			get_array_value_by_format();
		}

		private void setup_int4_list()
		{
			for(int i = 0; i < MAX_ARRAY_SIZE; i++)
			{
				// Test pattern: element i holds i + 5, e.g. 0 → 5 and 255 → 260.
				int4_list[i] = i+5;
			}
		}

		private void setup_int2_list()
		{
			for(int i = 0; i < MAX_ARRAY_SIZE; i++)
			{
				// Element i holds i + 7, which always fits in Int16 for i < 256.
				int2_list[i] = (Int16)(i+7);
			}
		}

		private void setup_int1_list()
		{
			for(int i = 0; i < MAX_ARRAY_SIZE; i++)
			{
				// The byte cast wraps past 255: index 250 stores 259 − 256 = 3.
				int1_list[i] = (Byte)(i+9);
			}
		}

		private void btnSetArrayVal_Click(object sender, System.EventArgs e)
		{
			// The test arrays are filled before get_id so they are ready even when the ID turns
			// out to be invalid.
			setup_int1_list();
			setup_int2_list();
			setup_int4_list();
			get_id();
			if(dv_class.valid == false)
			{
				return;
			}
			int item_size;
			IntPtr v_ptr;
			// The item size of the format chooses which test array is copied: 1 uses bytes, 2 uses
			// Int16 and 4 uses Int32. For example, a size of 3 with an I4 format copies 5, 6 and
			// 7.
			item_size = HSMS.D_GetItemCodeSize(dv_class.format);
			// The buffer holds size × item size bytes, e.g. 100 U2 items take 200 bytes. The
			// Marshal.Copy calls read size elements from arrays of MAX_ARRAY_SIZE, so size must
			// not exceed 256.
			v_ptr = Marshal.AllocCoTaskMem(dv_class.size*item_size);
			switch(item_size)
			{
				case 1:
					Marshal.Copy(int1_list, 0, v_ptr, dv_class.size);
					break;
				case 2:
					Marshal.Copy(int2_list, 0, v_ptr, dv_class.size);
					break;
				case 4:
					Marshal.Copy(int4_list, 0, v_ptr, dv_class.size);
					break;
				default:
					break;
			}

            // Dumps exactly the bytes that set_value will read, size × item size, before the call.
            eng_lib.hex_dump("*Eng4Class* -- DVVAL btnSetArrayVal()", v_ptr, dv_class.size * item_size);
			if(dv_class.set_value(v_ptr) < 0)
			{
				OutLog("  !! set error");
			}
			else
			{
				OutLog("  set OK");
			}
			// Freed only after set_value returns, because the engine reads the buffer during that
			// call.
			Marshal.FreeCoTaskMem(v_ptr);
		}

		private void get_array_value_by_format()
		{
			int sts;

			// L and A variables are not fixed-size item arrays, so they are not read through the
			// raw buffer.
			if( (dv_class.format == DshLib.DSJD_LONG)
				||
				(dv_class.format == DshLib.DSJD_STRING))
			{
				OutLog("!! this variable : L or A , no operation");
				return;
			}
			IntPtr vp;
			// Fixed 32768-byte buffer: the array must fit, e.g. at most 4096 items of an 8-byte
			// format.
			vp = Marshal.AllocCoTaskMem(32768);
			// get_value with an IntPtr writes the raw array into the buffer; a negative status is
			// an error and leaves nothing to display.
			sts = dv_class.get_value(vp);
			if(sts < 0)
			{
				OutLog("!! dv_class.get_value() error");
			}
			else
			{
				// disp_item_data decodes size items of the given format from the buffer.
				disp_data_item.disp_item_data(
					vp,
					dv_class.format,
					dv_class.size);
			}

			Marshal.FreeCoTaskMem(vp);
		}

		private void btnChangeSize_Click(object sender, System.EventArgs e)
		{
			// Always resizes to 100 elements. The value is stored in new_asize.
			new_asize = 100;
			get_id();
			int sts;
			// A non-negative status is treated as success and nothing is logged.
			sts = dv_class.resize_array(new_asize);
			if(sts < 0)
			{
				OutLog("!! dv_class.resize_array() error");
				return;
			}
		}

		private void btnChangeSizeZero_Click(object sender, System.EventArgs e)
		{
			get_id();
			int sts;
			// Shrinks the selected variable's array to no elements; only a failure is logged.
			sts = dv_class.resize_array(0);
			if(sts < 0)
			{
				OutLog("!! dv_class.resize_array_ZERO() error");
				return;
			}
		}

		private void setup_vid_list()
		{
			// Entries are stored in descending ID order, so index 0 is 8608 and index 7 is 8601,
			// the reverse of the order in which values are written below.
			list_vid[0] = 8608;
			list_vid[1] = 8607;
			list_vid[2] = 8606;
			list_vid[3] = 8605;
			list_vid[4] = 8604;
			list_vid[5] = 8603;
			list_vid[6] = 8602;
			list_vid[7] = 8601;

			// A separate DshDV writes U4 values to the eight linked IDs, so the ID selected
			// on dv_class is left as it was.
			DshEngClass.DshDV dvc = new DshDV();
			dvc.set_id(8601);
			dvc.set_value((UInt32)201);
			dvc.set_id(8602);
			dvc.set_value((UInt32)200);
			dvc.set_id(8603);
			dvc.set_value((UInt32)3111);
			dvc.set_id(8604);
			dvc.set_value((UInt32)15829);
			dvc.set_id(8605);
			dvc.set_value((UInt32)15859);
			dvc.set_id(8606);
			dvc.set_value((UInt32)15812);
			dvc.set_id(8607);
			dvc.set_value((UInt32)15826);
			dvc.set_id(8608);
			dvc.set_value((UInt32)15808);
			// The temporary object is disposed as soon as the eight writes are done.
			dvc.Dispose();
		}

		private void btnVidListSize_Click(object sender, System.EventArgs e)
		{
			// int.Parse throws on text that is not a number. The value is recorded and passed to
			// resize_L_VidList.
			max_list_size = int.Parse(txtListSize.Text.Trim());
			// The linked IDs are given values before the list is resized, so each entry then
			// refers to a variable that holds a value.
			setup_vid_list();
			get_id();
			int sts;
			sts = dv_class.resize_L_VidList(max_list_size);
			if(sts < 0)
			{
				OutLog("resize_L_VidList() error");
				return;
			}
			OutLog("resize_L_VidList() OK");
		}

		private void btnSetListAll_Click(object sender, System.EventArgs e)
		{
			int vid_count;
			// int.Parse throws if the text is not a number.
			vid_count = int.Parse(txtVidCount.Text.Trim());
			setup_vid_list();
			get_id();
			int sts;
			// Passes the first vid_count entries of list_vid in a single call. vid_count must not exceed 8.
			sts = dv_class.set_L_VidList(list_vid, vid_count);
			if(sts < 0)
			{
				OutLog("set_L_VidList() error");
				return;
			}
			OutLog("set_L_VidList() OK");
		}

		private void btnSetListOne_Click(object sender, System.EventArgs e)
		{
			int i;
			// Starting at 1 means "OK" is logged only if the last call returned exactly 0. A count
			// of 0 logs nothing.
			int sts = 1;
			setup_vid_list();
			get_id();

			// list_vid has 8 entries, so a larger count stops with an error at i=8. int.Parse
			// throws on text that is not a number.
			int list_count = int.Parse(txtVidCount.Text.Trim());

			for(i = 0; i < list_count; i++)
			{
				// Each call places one ID at position i. For example, a count of 3 sets positions
				// 0, 1 and 2 to 8608, 8607 and 8606. With a count of 10, the step at i=8 yields
				// -1, the error is logged with i=8, and "OK" is not logged.
				sts = (i < list_vid.Length) ? dv_class.set_L_VidList(list_vid[i], i) : -1;

				if(sts < 0)
				{
					OutLog("set_L_VidList() error  i="+i);
					break;
				}
			}
			if(sts == 0)
			{
				OutLog("set_L_VidList() OK");
			}
		}

		private void btnVidListSizeZero_Click(object sender, System.EventArgs e)
		{
			// Empties the linked-ID list of the selected variable.
			max_list_size = 0;
			get_id();
			int sts;
			// The same call used by btnVidListSize_Click, with size 0; only the log text differs.
			sts = dv_class.resize_L_VidList(max_list_size);
			if(sts < 0)
			{
				OutLog("resize_L_VidListZero() error");
				return;
			}
			OutLog("resize_L_VidListero() OK");
		}
	}
}
