/*
 * A Windows Forms window for working with recipes through the DshEngClass engine. A DshRecipe held
 * in rcp_class reads, sets and deletes recipe information by ID, and setup_list copies the
 * engine's ID list into id_list and the cbId combo. Each S15 button builds a sender object and a
 * response object, then picks a mode from cbBlock. Index 0 calls send with one of the static
 * callbacks, which display the reply and dispose it. Any other index calls send_wait and displays
 * the reply on the spot when the result is 0. formRCP_Load has to run before any button, since it
 * creates rcp_class and takes fm from the owner, and formRCP_FormClosing releases both.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace PrinoRix
{
	/// <summary>
	/// Instance state is the ID cache, the recipe object and the per-message response fields. The
	/// reply callbacks are static and reach the log only through formMain.fm.
	/// </summary>
	public class formRCP : System.Windows.Forms.Form
	{
		/// <summary>
		/// Capacity of id_list and name_list, and the maximum passed to get_id_list. Raising it
		/// must keep all three in step.
		/// </summary>
		const int MAX_ID = 256;

		//*************************************************************************
		// static メソッド定義
		//  echo=S15F3     SendEventNotifyでECHO返却は行わない仕様。
		//  echo=S15F5     
		//  echo=S15F7     
		//  echo=S15F9     
		//  echo=S15F13    
		//  echo=S15F17    
		//*************************************************************************

		//
		// S15F3に対する応答Callback
		//
		private static DshEngClass.DshCallback.callback_s15f3 cback_s15f3 = new DshEngClass.DshCallback.callback_s15f3(callback_S15F3);

		/// <summary>
		/// Reply handler for S15F3 in non-block mode. It always disposes errinfo, whatever
		/// end_status is, so once send has accepted the request the caller must not dispose that
		/// same object again.
		/// </summary>
		static int
			callback_S15F3(
				int end_status,
				ref DshEngClass.DshS15Rsp errinfo,
				uint upara
                )
		{
			// The static formMain.fm is used because a static callback has no access to this
			// form's fm field.
			formMain.fm.OutLog("  ! send_class send_s15f3 Callback() end_status = " + end_status.ToString() + "\n");
			if (end_status == 0)
			{
				// The first argument is the reply's function number, one above the request: S15F3
				// is answered by S15F4, so 4 is passed here.
				disp_rcp_info.disp_DshS15Rsp(4, ref errinfo);
			}
			// This must come after disp_DshS15Rsp, which reads errinfo. On a non-zero end_status
			// nothing is displayed, but the object is still released.
			errinfo.Dispose();
			return (0);
		}
        
		//
		// S15F5に対する応答Callback
		//
		private static DshEngClass.DshCallback.callback_s15f5 cback_s15f5 = new DshEngClass.DshCallback.callback_s15f5(callback_S15F5);

		/// <summary>
		/// Same flow as callback_S15F3, for the S15F5 reply: log the status, display only when
		/// end_status is 0, then dispose.
		/// </summary>
		static int
			callback_S15F5(
				int end_status,
				ref DshEngClass.DshS15Rsp errinfo,
				uint upara
				)
		{
			formMain.fm.OutLog("  ! send_class send_s15f5 Callback() end_status = " + end_status.ToString() + "\n");
			if (end_status == 0)
			{
				// S15F5 is answered by S15F6, so 6 is passed.
				disp_rcp_info.disp_DshS15Rsp(6, ref errinfo);
			}
			errinfo.Dispose();
			return (0);
		}

		//
		// S15F7に対する応答Callback
		//
		private static DshEngClass.DshCallback.callback_s15f7 cback_s15f7 = new DshEngClass.DshCallback.callback_s15f7(callback_S15F7);

		/// <summary>
		/// Same flow as callback_S15F3, except it also logs rmspace from the S15F8 reply before
		/// disposing.
		/// </summary>
		static int
			callback_S15F7(
				int end_status,
				ref DshEngClass.DshS15Rsp errinfo,
				uint upara
                )
		{
			formMain.fm.OutLog("  ! send_class.send_s15f7 Callback() end_status = " + end_status.ToString() + "\n");
			if (end_status == 0)
			{
				// S15F7 is answered by S15F8, so 8 is passed; rmspace is read only when end_status
				// is 0.
				disp_rcp_info.disp_DshS15Rsp(8, ref errinfo);
				formMain.fm.OutLog("    rmspace   = " + errinfo.rmspace.ToString());
			}
			errinfo.Dispose();
			return (0);
		}

		//
		// S15F9に対する応答Callback
		//
		private static DshEngClass.DshCallback.callback_s15f9 cback_s15f9 = new DshEngClass.DshCallback.callback_s15f9(callback_S15F9);

		/// <summary>
		/// Like callback_S15F7, but it also logs upara, whether or not the reply succeeded.
		/// </summary>
		static int
			callback_S15F9(
				int end_status,
				ref DshEngClass.DshS15Rsp errinfo,
				uint upara
                )
		{
			formMain.fm.OutLog("  ! send_class.send_s15f9 Callback() end_status = " + end_status.ToString() + "\n");
			formMain.fm.OutLog("    upara = " + upara.ToString() + "\n");
			if (end_status == 0)
			{
				// S15F9 is answered by S15F10, so 10 is passed.
				disp_rcp_info.disp_DshS15Rsp(10, ref errinfo);
				formMain.fm.OutLog("    rmspace   = " + errinfo.rmspace.ToString());
			}
			errinfo.Dispose();
			return (0);
		}

		//
		// S15F13に対する応答Callback
		//
		private static DshEngClass.DshCallback.callback_s15f13 cback_s15f13 = new DshEngClass.DshCallback.callback_s15f13(callback_S15F13);
        
		/// <summary>
		/// Same flow as callback_S15F9 (log status and upara, display on 0, dispose), for the
		/// S15F13 reply.
		/// </summary>
		static int
			callback_S15F13(
				int end_status,
				ref DshEngClass.DshS15Rsp errinfo,
				uint upara
				)
		{
			formMain.fm.OutLog("  ! send_class send_s15f13 Callback() end_status = " + end_status.ToString() + "\n");
			formMain.fm.OutLog("    upara = " + upara.ToString() + "\n");
			if (end_status == 0)
			{
				// S15F13 is answered by S15F14, so 14 is passed.
				disp_rcp_info.disp_DshS15Rsp(14, ref errinfo);
			}
			errinfo.Dispose();
			return (0);
		}

		//
		// S15F17に対する応答Callback
		//
		private static DshEngClass.DshCallback.callback_s15f17 cback_s15f17 = new DshEngClass.DshCallback.callback_s15f17(callback_S15F17);
        
		/// <summary>
		/// Takes DshRcpS15F18Rsp rather than DshS15Rsp. It is displayed through
		/// disp_DshRcpS15F18Rsp, which takes no function number.
		/// </summary>
		static int
			callback_S15F17(
				int end_status,
				ref DshEngClass.DshRcpS15F18Rsp errinfo,
				uint upara
				)
		{
			formMain.fm.OutLog("  ! send_class.send_s15f17() end_status = " + end_status.ToString() + "\n");
			if (end_status == 0)
			{
				disp_rcp_info.disp_DshRcpS15F18Rsp(ref errinfo);
			}
			errinfo.Dispose();
			return (0);
		}

		//*************************************************************************
		// メンバー変数
		//*************************************************************************

		private formMain fm;
		/// <summary>
		/// Number of valid leading entries in id_list and name_list. Entries past it are stale.
		/// </summary>
		private int id_count;
		/// <summary>
		/// Filled by get_id_list in setup_list and btnGetList_Click. Position i here is item i in
		/// cbId, which is how handlers turn SelectedIndex into an ID.
		/// </summary>
		private string[] id_list = new string[MAX_ID];
		private string[] name_list = new string[MAX_ID];
		/// <summary>
		/// Created in formRCP_Load and disposed in formRCP_FormClosing. setup_list and the info and
		/// state handlers all use it, so none can run before Load.
		/// </summary>
		private DshEngClass.DshRecipe rcp_class;
		/// <summary>
		/// One response object per message type. Each click replaces it. In callback mode the
		/// callback disposes the instance it was handed.
		/// </summary>
		private DshEngClass.DshS15Rsp errinfo3;
		private DshEngClass.DshS15Rsp errinfo5;
		private DshEngClass.DshS15Rsp errinfo7;
		private DshEngClass.DshS15Rsp errinfo9;
		private DshEngClass.DshS15Rsp errinfo13;
		/// <summary>
		/// Its type matches the parameter of callback_S15F17 and send_wait for S15F17, unlike the
		/// DshS15Rsp fields above.
		/// </summary>
		private DshEngClass.DshRcpS15F18Rsp errinfo17;

        /// <summary>
        /// 必要なデザイナ変数です。
        /// </summary>
        private System.ComponentModel.Container components = null;
		internal System.Windows.Forms.Label label5;
		internal System.Windows.Forms.TextBox txtRcpBody;
		internal System.Windows.Forms.Label label8;
		internal System.Windows.Forms.TextBox txtParaV1;
		internal System.Windows.Forms.Label label7;
		internal System.Windows.Forms.TextBox txtParaN1;
		internal System.Windows.Forms.Label label6;
		internal System.Windows.Forms.TextBox txtParaN2;
		internal System.Windows.Forms.Label label2;
		internal System.Windows.Forms.Button btnQuit;
		internal System.Windows.Forms.TextBox txtParaV2;
		internal System.Windows.Forms.GroupBox groupBox1;
		/// <summary>
		/// Handlers that index id_list use SelectedIndex. The S15 senders use Text instead, so an
		/// ID typed by hand reaches those messages even if it is not in the list.
		/// </summary>
		internal System.Windows.Forms.ComboBox cbId;
		internal System.Windows.Forms.Label label1;
		private System.Windows.Forms.GroupBox groupBox2;
		internal System.Windows.Forms.Label label11;
		internal System.Windows.Forms.TextBox txtSecCode;
		internal System.Windows.Forms.Button btnS15F17;
		internal System.Windows.Forms.Button btnS15F13;
		internal System.Windows.Forms.Button btnS15F9;
		internal System.Windows.Forms.Button btnS15F7;
		internal System.Windows.Forms.Label label10;
		internal System.Windows.Forms.TextBox txtNewRcp;
		internal System.Windows.Forms.ComboBox cbS15F3;
		internal System.Windows.Forms.Label label9;
		internal System.Windows.Forms.Button btnS15F5;
		internal System.Windows.Forms.Button btnS15F3;
		private System.Windows.Forms.GroupBox groupBox3;
		internal System.Windows.Forms.Label label4;
		internal System.Windows.Forms.Button btnGetState;
		internal System.Windows.Forms.Button btnSetState;
		internal System.Windows.Forms.Button btnDelIno;
		internal System.Windows.Forms.Button btnGetInfo;
		internal System.Windows.Forms.Button btnSetInfo;
		internal System.Windows.Forms.ComboBox cbState;
		internal System.Windows.Forms.Button btnAlloc;
		internal System.Windows.Forms.Button btnGetList;
		private System.Windows.Forms.Button btnRefresh;
		internal System.Windows.Forms.Label label3;
		internal System.Windows.Forms.Label label14;
		internal System.Windows.Forms.Label label13;
		internal System.Windows.Forms.Label label12;
		internal System.Windows.Forms.Label label16;
		internal System.Windows.Forms.Label label15;
		internal System.Windows.Forms.Label label17;
		/// <summary>
		/// Index 0 selects send with a callback, and any other index selects send_wait.
		/// formRCP_Load starts it at 0.
		/// </summary>
		internal System.Windows.Forms.ComboBox cbBlock;

		/// <summary>
		/// Only builds the controls. The engine objects and the owner link are set up later, in
		/// formRCP_Load.
		/// </summary>
		public
			formRCP()
		{
			//
			// Windows フォーム デザイナ サポートに必須です。
			//
			InitializeComponent();
		}

		//*************************************************************************

		private void
			formRCP_Load(
				object sender,
				System.EventArgs e
				)
		{
			this.Top = 0;

			// The form must be shown with a formMain as Owner. Another owner type fails the cast,
			// and no owner leaves fm null before fm.Left is read.
			fm = (formMain)this.Owner;
			// Places the form just right of the owner. For example, an owner at Left 100 with
			// Width 400 puts this form at Left 500.
			this.Left = fm.Left + fm.Width;

			// The ID given here is not what later calls rely on. btnSetInfo_Click assigns id
			// before set(), and get and delete take the ID as an argument.
			rcp_class = new DshEngClass.DshRecipe(" ");

			// Must follow the line above, because setup_list calls get_id_list on rcp_class.
			setup_list();

			// Index 0 is the non-block (callback) mode, so that is the default on opening.
			this.cbBlock.SelectedIndex = 0;

			return;
		}

		//*************************************************************************

		/// <summary>
		/// 使用されているリソースに後処理を実行します。
		/// </summary>
		protected override void
			Dispose(
				bool disposing
				)
		{
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			// rcp_class is not released here; formRCP_FormClosing disposes it.
			base.Dispose(disposing);
		}

		//*************************************************************************
		//
		// Windows フォーム デザイナで生成されたコード
		//
		#region Windows フォーム デザイナで生成されたコード

		private void
			InitializeComponent()
		{
			this.label5 = new System.Windows.Forms.Label();
			this.txtRcpBody = new System.Windows.Forms.TextBox();
			this.label8 = new System.Windows.Forms.Label();
			this.txtParaV1 = new System.Windows.Forms.TextBox();
			this.label7 = new System.Windows.Forms.Label();
			this.txtParaN1 = new System.Windows.Forms.TextBox();
			this.label6 = new System.Windows.Forms.Label();
			this.txtParaN2 = new System.Windows.Forms.TextBox();
			this.label2 = new System.Windows.Forms.Label();
			this.btnQuit = new System.Windows.Forms.Button();
			this.txtParaV2 = new System.Windows.Forms.TextBox();
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.cbId = new System.Windows.Forms.ComboBox();
			this.label1 = new System.Windows.Forms.Label();
			this.groupBox2 = new System.Windows.Forms.GroupBox();
			this.label17 = new System.Windows.Forms.Label();
			this.cbBlock = new System.Windows.Forms.ComboBox();
			this.label16 = new System.Windows.Forms.Label();
			this.label15 = new System.Windows.Forms.Label();
			this.label14 = new System.Windows.Forms.Label();
			this.label13 = new System.Windows.Forms.Label();
			this.label12 = new System.Windows.Forms.Label();
			this.label3 = new System.Windows.Forms.Label();
			this.label11 = new System.Windows.Forms.Label();
			this.txtSecCode = new System.Windows.Forms.TextBox();
			this.btnS15F17 = new System.Windows.Forms.Button();
			this.btnS15F13 = new System.Windows.Forms.Button();
			this.btnS15F9 = new System.Windows.Forms.Button();
			this.btnS15F7 = new System.Windows.Forms.Button();
			this.label10 = new System.Windows.Forms.Label();
			this.txtNewRcp = new System.Windows.Forms.TextBox();
			this.cbS15F3 = new System.Windows.Forms.ComboBox();
			this.label9 = new System.Windows.Forms.Label();
			this.btnS15F5 = new System.Windows.Forms.Button();
			this.btnS15F3 = new System.Windows.Forms.Button();
			this.groupBox3 = new System.Windows.Forms.GroupBox();
			this.label4 = new System.Windows.Forms.Label();
			this.btnGetState = new System.Windows.Forms.Button();
			this.btnSetState = new System.Windows.Forms.Button();
			this.btnDelIno = new System.Windows.Forms.Button();
			this.btnGetInfo = new System.Windows.Forms.Button();
			this.btnSetInfo = new System.Windows.Forms.Button();
			this.cbState = new System.Windows.Forms.ComboBox();
			this.btnAlloc = new System.Windows.Forms.Button();
			this.btnGetList = new System.Windows.Forms.Button();
			this.btnRefresh = new System.Windows.Forms.Button();
			this.groupBox1.SuspendLayout();
			this.groupBox2.SuspendLayout();
			this.groupBox3.SuspendLayout();
			this.SuspendLayout();
			// 
			// label5
			// 
			this.label5.Location = new System.Drawing.Point(8, 48);
			this.label5.Name = "label5";
			this.label5.Size = new System.Drawing.Size(48, 16);
			this.label5.TabIndex = 57;
			this.label5.Text = "paranm2";
			// 
			// txtRcpBody
			// 
			this.txtRcpBody.Location = new System.Drawing.Point(56, 80);
			this.txtRcpBody.Name = "txtRcpBody";
			this.txtRcpBody.Size = new System.Drawing.Size(104, 19);
			this.txtRcpBody.TabIndex = 56;
			this.txtRcpBody.Text = "rcpbody-A";
			// 
			// label8
			// 
			this.label8.Location = new System.Drawing.Point(8, 80);
			this.label8.Name = "label8";
			this.label8.Size = new System.Drawing.Size(48, 16);
			this.label8.TabIndex = 55;
			this.label8.Text = "rcpbody";
			// 
			// txtParaV1
			// 
			this.txtParaV1.Location = new System.Drawing.Point(216, 16);
			this.txtParaV1.Name = "txtParaV1";
			this.txtParaV1.Size = new System.Drawing.Size(104, 19);
			this.txtParaV1.TabIndex = 54;
			this.txtParaV1.Text = "54321";
			// 
			// label7
			// 
			this.label7.Location = new System.Drawing.Point(168, 16);
			this.label7.Name = "label7";
			this.label7.Size = new System.Drawing.Size(48, 16);
			this.label7.TabIndex = 53;
			this.label7.Text = "paraval1";
			// 
			// txtParaN1
			// 
			this.txtParaN1.Location = new System.Drawing.Point(56, 16);
			this.txtParaN1.Name = "txtParaN1";
			this.txtParaN1.Size = new System.Drawing.Size(104, 19);
			this.txtParaN1.TabIndex = 52;
			this.txtParaN1.Text = "rcppara1";
			// 
			// label6
			// 
			this.label6.Location = new System.Drawing.Point(8, 16);
			this.label6.Name = "label6";
			this.label6.Size = new System.Drawing.Size(48, 16);
			this.label6.TabIndex = 51;
			this.label6.Text = "paranm1";
			// 
			// txtParaN2
			// 
			this.txtParaN2.Location = new System.Drawing.Point(56, 48);
			this.txtParaN2.Name = "txtParaN2";
			this.txtParaN2.Size = new System.Drawing.Size(104, 19);
			this.txtParaN2.TabIndex = 58;
			this.txtParaN2.Text = "rcppara2";
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(168, 48);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(48, 16);
			this.label2.TabIndex = 59;
			this.label2.Text = "paraval2";
			// 
			// btnQuit
			// 
			this.btnQuit.Location = new System.Drawing.Point(297, 449);
			this.btnQuit.Name = "btnQuit";
			this.btnQuit.Size = new System.Drawing.Size(53, 23);
			this.btnQuit.TabIndex = 140;
			this.btnQuit.Text = "閉じる";
			this.btnQuit.Click += new System.EventHandler(this.btnQuit_Click);
			// 
			// txtParaV2
			// 
			this.txtParaV2.Location = new System.Drawing.Point(216, 48);
			this.txtParaV2.Name = "txtParaV2";
			this.txtParaV2.Size = new System.Drawing.Size(104, 19);
			this.txtParaV2.TabIndex = 60;
			this.txtParaV2.Text = "12345";
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.Add(this.txtParaV2);
			this.groupBox1.Controls.Add(this.label2);
			this.groupBox1.Controls.Add(this.txtParaN2);
			this.groupBox1.Controls.Add(this.label5);
			this.groupBox1.Controls.Add(this.txtRcpBody);
			this.groupBox1.Controls.Add(this.label8);
			this.groupBox1.Controls.Add(this.txtParaV1);
			this.groupBox1.Controls.Add(this.label7);
			this.groupBox1.Controls.Add(this.txtParaN1);
			this.groupBox1.Controls.Add(this.label6);
			this.groupBox1.Location = new System.Drawing.Point(12, 152);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.Size = new System.Drawing.Size(337, 107);
			this.groupBox1.TabIndex = 155;
			this.groupBox1.TabStop = false;
			this.groupBox1.Text = "ﾚｼﾋﾟﾊﾟﾗﾒｰﾀ";
			// 
			// cbId
			// 
			this.cbId.Location = new System.Drawing.Point(80, 7);
			this.cbId.Name = "cbId";
			this.cbId.Size = new System.Drawing.Size(189, 20);
			this.cbId.TabIndex = 136;
			this.cbId.Text = "comboBox1";
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(8, 7);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(64, 16);
			this.label1.TabIndex = 135;
			this.label1.Text = "RCPID選択";
			// 
			// groupBox2
			// 
			this.groupBox2.Controls.Add(this.label17);
			this.groupBox2.Controls.Add(this.cbBlock);
			this.groupBox2.Controls.Add(this.label16);
			this.groupBox2.Controls.Add(this.label15);
			this.groupBox2.Controls.Add(this.label14);
			this.groupBox2.Controls.Add(this.label13);
			this.groupBox2.Controls.Add(this.label12);
			this.groupBox2.Controls.Add(this.label3);
			this.groupBox2.Controls.Add(this.label11);
			this.groupBox2.Controls.Add(this.txtSecCode);
			this.groupBox2.Controls.Add(this.btnS15F17);
			this.groupBox2.Controls.Add(this.btnS15F13);
			this.groupBox2.Controls.Add(this.btnS15F9);
			this.groupBox2.Controls.Add(this.btnS15F7);
			this.groupBox2.Controls.Add(this.label10);
			this.groupBox2.Controls.Add(this.txtNewRcp);
			this.groupBox2.Controls.Add(this.cbS15F3);
			this.groupBox2.Controls.Add(this.label9);
			this.groupBox2.Controls.Add(this.btnS15F5);
			this.groupBox2.Controls.Add(this.btnS15F3);
			this.groupBox2.Location = new System.Drawing.Point(10, 259);
			this.groupBox2.Name = "groupBox2";
			this.groupBox2.Size = new System.Drawing.Size(338, 184);
			this.groupBox2.TabIndex = 169;
			this.groupBox2.TabStop = false;
			this.groupBox2.Text = "メッセージ送信";
			// 
			// label17
			// 
			this.label17.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(128)));
			this.label17.Location = new System.Drawing.Point(179, 15);
			this.label17.Name = "label17";
			this.label17.Size = new System.Drawing.Size(67, 17);
			this.label17.TabIndex = 188;
			this.label17.Text = "送信ﾓｰﾄﾞ";
			// 
			// cbBlock
			// 
			this.cbBlock.Font = new System.Drawing.Font("ＭＳ 明朝", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(128)));
			this.cbBlock.Items.AddRange(new object[] {
            "非ﾌﾞﾛｯｸﾓｰﾄﾞ",
            "ﾌﾞﾛｯｸﾓｰﾄﾞ"});
			this.cbBlock.Location = new System.Drawing.Point(247, 12);
			this.cbBlock.Name = "cbBlock";
			this.cbBlock.Size = new System.Drawing.Size(90, 20);
			this.cbBlock.TabIndex = 187;
			// 
			// label16
			// 
			this.label16.Location = new System.Drawing.Point(235, 136);
			this.label16.Name = "label16";
			this.label16.Size = new System.Drawing.Size(87, 12);
			this.label16.TabIndex = 186;
			this.label16.Text = "retrieve request";
			// 
			// label15
			// 
			this.label15.Location = new System.Drawing.Point(19, 136);
			this.label15.Name = "label15";
			this.label15.Size = new System.Drawing.Size(87, 12);
			this.label15.TabIndex = 185;
			this.label15.Text = "space request";
			// 
			// label14
			// 
			this.label14.Location = new System.Drawing.Point(243, 85);
			this.label14.Name = "label14";
			this.label14.Size = new System.Drawing.Size(87, 12);
			this.label14.TabIndex = 184;
			this.label14.Text = "create";
			// 
			// label13
			// 
			this.label13.Location = new System.Drawing.Point(19, 85);
			this.label13.Name = "label13";
			this.label13.Size = new System.Drawing.Size(87, 12);
			this.label13.TabIndex = 183;
			this.label13.Text = "rename request";
			// 
			// label12
			// 
			this.label12.Location = new System.Drawing.Point(235, 34);
			this.label12.Name = "label12";
			this.label12.Size = new System.Drawing.Size(87, 12);
			this.label12.TabIndex = 182;
			this.label12.Text = "status request";
			// 
			// label3
			// 
			this.label3.Location = new System.Drawing.Point(19, 32);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(87, 12);
			this.label3.TabIndex = 181;
			this.label3.Text = "name action";
			// 
			// label11
			// 
			this.label11.Location = new System.Drawing.Point(165, 137);
			this.label11.Name = "label11";
			this.label11.Size = new System.Drawing.Size(64, 16);
			this.label11.TabIndex = 180;
			this.label11.Text = "rcpseccode";
			// 
			// txtSecCode
			// 
			this.txtSecCode.Location = new System.Drawing.Point(181, 153);
			this.txtSecCode.Name = "txtSecCode";
			this.txtSecCode.Size = new System.Drawing.Size(40, 19);
			this.txtSecCode.TabIndex = 179;
			this.txtSecCode.Text = "1";
			// 
			// btnS15F17
			// 
			this.btnS15F17.Location = new System.Drawing.Point(229, 153);
			this.btnS15F17.Name = "btnS15F17";
			this.btnS15F17.Size = new System.Drawing.Size(104, 23);
			this.btnS15F17.TabIndex = 178;
			this.btnS15F17.Text = "S15F17送信";
			this.btnS15F17.Click += new System.EventHandler(this.btnS15F17_Click);
			// 
			// btnS15F13
			// 
			this.btnS15F13.Location = new System.Drawing.Point(229, 98);
			this.btnS15F13.Name = "btnS15F13";
			this.btnS15F13.Size = new System.Drawing.Size(104, 23);
			this.btnS15F13.TabIndex = 177;
			this.btnS15F13.Text = "S15F13送信";
			this.btnS15F13.Click += new System.EventHandler(this.btnS15F13_Click);
			// 
			// btnS15F9
			// 
			this.btnS15F9.Location = new System.Drawing.Point(229, 47);
			this.btnS15F9.Name = "btnS15F9";
			this.btnS15F9.Size = new System.Drawing.Size(104, 23);
			this.btnS15F9.TabIndex = 176;
			this.btnS15F9.Text = "S15F9送信";
			this.btnS15F9.Click += new System.EventHandler(this.btnS15F9_Click);
			// 
			// btnS15F7
			// 
			this.btnS15F7.Location = new System.Drawing.Point(5, 153);
			this.btnS15F7.Name = "btnS15F7";
			this.btnS15F7.Size = new System.Drawing.Size(104, 23);
			this.btnS15F7.TabIndex = 175;
			this.btnS15F7.Text = "S15F7送信";
			this.btnS15F7.Click += new System.EventHandler(this.btnS15F7_Click);
			// 
			// label10
			// 
			this.label10.Location = new System.Drawing.Point(128, 86);
			this.label10.Name = "label10";
			this.label10.Size = new System.Drawing.Size(64, 12);
			this.label10.TabIndex = 174;
			this.label10.Text = "new name";
			// 
			// txtNewRcp
			// 
			this.txtNewRcp.Location = new System.Drawing.Point(112, 100);
			this.txtNewRcp.Name = "txtNewRcp";
			this.txtNewRcp.Size = new System.Drawing.Size(104, 19);
			this.txtNewRcp.TabIndex = 173;
			this.txtNewRcp.Text = "RCP0012NEW";
			// 
			// cbS15F3
			// 
			this.cbS15F3.Items.AddRange(new object[] {
            "Create",
            "Delete"});
			this.cbS15F3.Location = new System.Drawing.Point(117, 55);
			this.cbS15F3.Name = "cbS15F3";
			this.cbS15F3.Size = new System.Drawing.Size(104, 20);
			this.cbS15F3.TabIndex = 172;
			this.cbS15F3.Text = "Create";
			// 
			// label9
			// 
			this.label9.Location = new System.Drawing.Point(133, 39);
			this.label9.Name = "label9";
			this.label9.Size = new System.Drawing.Size(64, 16);
			this.label9.TabIndex = 171;
			this.label9.Text = "rmnscmd";
			// 
			// btnS15F5
			// 
			this.btnS15F5.Location = new System.Drawing.Point(5, 98);
			this.btnS15F5.Name = "btnS15F5";
			this.btnS15F5.Size = new System.Drawing.Size(104, 23);
			this.btnS15F5.TabIndex = 170;
			this.btnS15F5.Text = "S15F5送信";
			this.btnS15F5.Click += new System.EventHandler(this.btnS15F5_Click);
			// 
			// btnS15F3
			// 
			this.btnS15F3.Location = new System.Drawing.Point(5, 47);
			this.btnS15F3.Name = "btnS15F3";
			this.btnS15F3.Size = new System.Drawing.Size(104, 23);
			this.btnS15F3.TabIndex = 169;
			this.btnS15F3.Text = "S15F3送信";
			this.btnS15F3.Click += new System.EventHandler(this.btnS15F3_Click);
			// 
			// groupBox3
			// 
			this.groupBox3.Controls.Add(this.label4);
			this.groupBox3.Controls.Add(this.btnGetState);
			this.groupBox3.Controls.Add(this.btnSetState);
			this.groupBox3.Controls.Add(this.btnDelIno);
			this.groupBox3.Controls.Add(this.btnGetInfo);
			this.groupBox3.Controls.Add(this.btnSetInfo);
			this.groupBox3.Controls.Add(this.cbState);
			this.groupBox3.Controls.Add(this.btnAlloc);
			this.groupBox3.Controls.Add(this.btnGetList);
			this.groupBox3.Location = new System.Drawing.Point(12, 29);
			this.groupBox3.Name = "groupBox3";
			this.groupBox3.Size = new System.Drawing.Size(338, 122);
			this.groupBox3.TabIndex = 170;
			this.groupBox3.TabStop = false;
			this.groupBox3.Text = "情報ｱｸｾｽ";
			// 
			// label4
			// 
			this.label4.Location = new System.Drawing.Point(134, 74);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(40, 16);
			this.label4.TabIndex = 164;
			this.label4.Text = "state";
			// 
			// btnGetState
			// 
			this.btnGetState.Location = new System.Drawing.Point(230, 90);
			this.btnGetState.Name = "btnGetState";
			this.btnGetState.Size = new System.Drawing.Size(104, 23);
			this.btnGetState.TabIndex = 163;
			this.btnGetState.Text = "RCP state取得";
			this.btnGetState.Click += new System.EventHandler(this.btnGetState_Click);
			// 
			// btnSetState
			// 
			this.btnSetState.Location = new System.Drawing.Point(6, 90);
			this.btnSetState.Name = "btnSetState";
			this.btnSetState.Size = new System.Drawing.Size(104, 23);
			this.btnSetState.TabIndex = 162;
			this.btnSetState.Text = "RCP state設定";
			this.btnSetState.Click += new System.EventHandler(this.btnSetState_Click);
			// 
			// btnDelIno
			// 
			this.btnDelIno.Location = new System.Drawing.Point(230, 48);
			this.btnDelIno.Name = "btnDelIno";
			this.btnDelIno.Size = new System.Drawing.Size(104, 23);
			this.btnDelIno.TabIndex = 161;
			this.btnDelIno.Text = "RCP情報削除";
			this.btnDelIno.Click += new System.EventHandler(this.btnDelIno_Click_1);
			// 
			// btnGetInfo
			// 
			this.btnGetInfo.Location = new System.Drawing.Point(118, 48);
			this.btnGetInfo.Name = "btnGetInfo";
			this.btnGetInfo.Size = new System.Drawing.Size(104, 23);
			this.btnGetInfo.TabIndex = 160;
			this.btnGetInfo.Text = "RCP情報取得";
			this.btnGetInfo.Click += new System.EventHandler(this.btnGetInfo_Click);
			// 
			// btnSetInfo
			// 
			this.btnSetInfo.Location = new System.Drawing.Point(6, 48);
			this.btnSetInfo.Name = "btnSetInfo";
			this.btnSetInfo.Size = new System.Drawing.Size(104, 23);
			this.btnSetInfo.TabIndex = 159;
			this.btnSetInfo.Text = "RCP情報設定";
			this.btnSetInfo.Click += new System.EventHandler(this.btnSetInfo_Click);
			// 
			// cbState
			// 
			this.cbState.Items.AddRange(new object[] {
            "SETUP",
            "READY",
            "SELECTING",
            "STOP"});
			this.cbState.Location = new System.Drawing.Point(118, 90);
			this.cbState.Name = "cbState";
			this.cbState.Size = new System.Drawing.Size(104, 20);
			this.cbState.TabIndex = 165;
			this.cbState.Text = "SETUP";
			// 
			// btnAlloc
			// 
			this.btnAlloc.Location = new System.Drawing.Point(6, 18);
			this.btnAlloc.Name = "btnAlloc";
			this.btnAlloc.Size = new System.Drawing.Size(104, 24);
			this.btnAlloc.TabIndex = 143;
			this.btnAlloc.Text = "新規ID割り当て";
			this.btnAlloc.Click += new System.EventHandler(this.btnAlloc_Click);
			// 
			// btnGetList
			// 
			this.btnGetList.Location = new System.Drawing.Point(118, 18);
			this.btnGetList.Name = "btnGetList";
			this.btnGetList.Size = new System.Drawing.Size(104, 23);
			this.btnGetList.TabIndex = 142;
			this.btnGetList.Text = "IDﾘｽﾄ表示";
			this.btnGetList.Click += new System.EventHandler(this.btnGetList_Click);
			// 
			// btnRefresh
			// 
			this.btnRefresh.Location = new System.Drawing.Point(282, 7);
			this.btnRefresh.Name = "btnRefresh";
			this.btnRefresh.Size = new System.Drawing.Size(50, 20);
			this.btnRefresh.TabIndex = 171;
			this.btnRefresh.Text = "更新";
			this.btnRefresh.UseVisualStyleBackColor = true;
			this.btnRefresh.Click += new System.EventHandler(this.btnRefresh_Click);
			// 
			// formRCP
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(352, 473);
			this.Controls.Add(this.btnRefresh);
			this.Controls.Add(this.groupBox3);
			this.Controls.Add(this.groupBox2);
			this.Controls.Add(this.btnQuit);
			this.Controls.Add(this.groupBox1);
			this.Controls.Add(this.cbId);
			this.Controls.Add(this.label1);
			this.Name = "formRCP";
			this.Text = "formRCP";
			this.Load += new System.EventHandler(this.formRCP_Load);
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formRCP_FormClosing);
			this.groupBox1.ResumeLayout(false);
			this.groupBox1.PerformLayout();
			this.groupBox2.ResumeLayout(false);
			this.groupBox2.PerformLayout();
			this.groupBox3.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

		/// <summary>
		/// Rebuilds cbId from the engine's ID list. Handlers read id_list[cbId.SelectedIndex], so
		/// the combo items must stay in the same order as id_list. When the list is empty, only
		/// "----" is shown and nothing is selected.
		/// </summary>
		private void
			setup_list()
		{
			//IDリスト取得
			id_count = rcp_class.get_id_list(id_list, name_list, MAX_ID);
			// Clearing first keeps items from an earlier call from outliving a shorter new list.
			cbId.Items.Clear();
			// Set after Clear so an empty list still shows "----". When IDs exist, selecting index
			// 0 below replaces this text with id_list[0].
			cbId.Text = "----";
			// A zero or negative count is treated as empty, and loops elsewhere over id_count then
			// run zero times.
			if (id_count > 0)
			{
				// For example, id_count 3 adds id_list[0], id_list[1] and id_list[2], in that
				// order.
				for (int i = 0; i < id_count; i++)
				{
					cbId.Items.Add(id_list[i]);
				}
				cbId.SelectedIndex = 0;
			}

			return;
		}

		private void
			formRCP_FormClosing(
				object sender,
				System.Windows.Forms.FormClosingEventArgs e
				)
		{
			// Releases the form's recipe object and re-enables the main window's button that opens
			// this form.
			rcp_class.Dispose();
			// fm is the owner captured in formRCP_Load. This line would throw if Load had not set
			// it.
			fm.btnRcp.Enabled = true;
			class_form_info.reset_form_info(class_form_info.FX_RCP);
		}

		//*************************************************************************

		private void
			btnQuit_Click(
				object sender,
				System.EventArgs e
				)
		{
			// Close raises FormClosing, where rcp_class is disposed and the main window's button
			// is re-enabled.
			this.Close();
		}

		//*************************************************************************

		private void
			OutLog(
				string str
                )
		{
			// Adds the newline the callers leave off. Text that already ends in "\n", as in
			// btnGetList_Click, therefore ends with a blank line.
			formMain.fm.OutLog(str + "\n");
			return;
		}

		//*************************************************************************

		private void
			disp_rcp_class()
		{
			disp_rcp_info.disp_DshRecipe(ref rcp_class);
			// An empty message writes just a newline, separating the recipe dump from later
			// output.
			this.OutLog("");
			return;
		}

		private void btnAlloc_Click(object sender, System.EventArgs e)
		{
			int ei;

			string rcp_id = "";
			// Any non-zero result from DlgBox ends the handler without allocating anything.
			ei = DshFormLib.Dlg.DlgBox("Allocate RCPID ", "AllocateするRCPIDを入力してください。", "RCPID001", ref rcp_id);
			if (ei == 0)
			{
				// クラスにNEW(割り当て+情報登録)
				ei = rcp_class.alloc_id(rcp_id);
				// The result is only logged. The list below is reloaded whether or not alloc_id
				// succeeded.
				this.OutLog("  rcp_class.alloc_id() ei = " + ei.ToString());

				// setup_list already selected index 0. The loop moves the selection to the new ID
				// only if the engine reports it.
				setup_list();

				//割り当てたIDを前面に表示
				for (int i = 0; i < id_count; i++)
				{
					// String == compares by value, so the loop finds the ID even though id_list
					// was just replaced by get_id_list.
					if (id_list[i] == rcp_id)
					{
						cbId.SelectedIndex = i;
						// Returning on the first match stops the scan once the selection is
						// placed.
						return;
					}
				}
			}
		}

		private void btnGetList_Click(object sender, System.EventArgs e)
		{
			id_count = rcp_class.get_id_list(id_list, name_list, MAX_ID);
			// Indices are zero-based, so three IDs print as 0, 1 and 2.
			for (int i=0; i<id_count; i++)
			{
				// LeftPad to width 3 aligns the index column, for example 7 prints as "  7".
				this.OutLog("   " + DshEngClass.DshLib.LeftPad(i.ToString(), 3) + ". = " + id_list[i] + "\n");
			}
			// Reads the list a second time so the combo matches what was just logged.
			setup_list();
		}

		//
		// 情報をECに送信
		//
		private void btnSetInfo_Click(object sender, System.EventArgs e)
		{
			int ei;

			// The ID is taken from the current selection before the attributes are loaded and
			// set() is called.
			if (cbId.SelectedIndex < 0)
			{
				this.OutLog("!! rcpid invalid");
				return;
			}
			// The ID comes from id_list, not cbId.Text, so text typed into the combo is ignored
			// here.
			rcp_class.id = id_list[cbId.SelectedIndex];

			// クラスにSET対象情報を登録
			ei = set_rcpinfo();
			// set_rcpinfo returns 0 as shown, so the handler goes on to set().
			if (ei != 0)
			{
				return;
			}

			// クラス状態を送信
			ei = rcp_class.set();
			this.OutLog("  rcp_class.set()  ei=" + ei.ToString());

			// クラスの情報を表示
			disp_rcp_class();
		}

		//
		// 情報をECから受信
		//
		private void btnGetInfo_Click(object sender, System.EventArgs e)
		{
			int ei;

			// クラス状態を取得
			if (cbId.SelectedIndex < 0)
			{
				this.OutLog("!! rcpid invalid");
				return;
			}
			// get() takes the ID directly. rcp_class.id is not assigned first, unlike in
			// btnSetInfo_Click.
			ei = rcp_class.get(id_list[cbId.SelectedIndex]);
			this.OutLog("  rcp_class.get() ei=" + ei.ToString());

			// A non-negative result counts as success here, unlike the send paths, which show
			// results only on 0.
			if (ei >= 0)
			{
				// クラスの情報を表示
				disp_rcp_class();
			}
		}

		private void btnDelIno_Click(object sender, System.EventArgs e)
		{
			//
			// RCP情報削除
			//
			int ei;

			if (cbId.SelectedIndex < 0)
			{
				this.OutLog("!! rcpid invalid");
				return;
			}
			// The result is logged, and the list is reloaded next so the deleted ID leaves cbId.
			ei = rcp_class.delete(id_list[cbId.SelectedIndex]);
			this.OutLog("  rcp_class.delete() ei=" + ei.ToString());

			// Reloading also moves the selection back to index 0 when any IDs remain.
			setup_list();
		}

		/// <summary>
		/// Stores SelectedIndex as is, so when no item is selected the value -1 is assigned.
		/// </summary>
		private void btnSetState_Click(object sender, System.EventArgs e)
		{
			//
			// RCPstate設定
			//
			// The value follows the item order: 0 SETUP, 1 READY, 2 SELECTING, 3 STOP. It changes
			// only the local rcp_class and sends nothing.
			rcp_class.state = cbState.SelectedIndex;

		}

		/// <summary>
		/// Shows rcp_class.state as left by the last get() or btnSetState_Click. It is not re-read
		/// for the ID shown in cbId.
		/// </summary>
		private void btnGetState_Click(object sender, System.EventArgs e)
		{
			//
			// RCPstate取得
			//
			this.OutLog("    rcpid = " + cbId.Text + "  state = " + rcp_class.state.ToString());

		}

		private void btnS15F3_Click(object sender, System.EventArgs e)
		{
			int ei;
			// A new sender is made on each click and disposed at the end, in both modes.
			DshEngClass.DshS15F3Send s15f3_class = new DshEngClass.DshS15F3Send();

			// Replaces the field's earlier reference. The previous instance was handed to its
			// callback or to the branch below.
			errinfo3 = new DshEngClass.DshS15Rsp(0);

			// The value follows the item order: 0 Create, 1 Delete.
			int rmnscmd = cbS15F3.SelectedIndex;
			// Index 0 sends with a callback and returns at once. Any other index blocks in
			// send_wait until the reply comes.
			if (this.cbBlock.SelectedIndex == 0)
			{
				// Uses cbId.Text rather than id_list, so a typed ID is sent as is.
				ei = s15f3_class.send(cbId.Text,
										rmnscmd,
										ref errinfo3,
										cback_s15f3,	// コールバックメソッド指定
										1503);	// ユーザパラメーター指定

				// A negative result means the request was not accepted and the callback will not
				// run, so the response is released here. On 0 or above, the callback owns it.
				if (ei < 0)
				{
					errinfo3.Dispose();
				}
				this.OutLog("  send_class.send_s15f3() ei = " + ei.ToString());
				this.OutLog("    rcpid = " + s15f3_class.rcpid);
			}
			else
			{
				ei = s15f3_class.send_wait(cbId.Text, rmnscmd, ref errinfo3);
				this.OutLog("  S15F3 send_wait(block mode) ei=" + ei.ToString());
				if (ei == 0)
				{
					// The same display the S15F3 callback does, run inline because send_wait has
					// already returned the reply.
					disp_rcp_info.disp_DshS15Rsp(4, ref errinfo3);
					errinfo3.Dispose();
				}
			}
			// Disposed once send or send_wait returns. The callback gets only errinfo, not this
			// sender.
			s15f3_class.Dispose();
			return;
		}

		private void btnS15F5_Click(object sender, System.EventArgs e)
		{
			// シーケンス9.3.2.5
			int ei;

			DshEngClass.DshS15F5Send s15f5_class = new DshEngClass.DshS15F5Send();

			errinfo5 = new DshEngClass.DshS15Rsp(0);

			string rcpid	= cbId.Text;
			// Only the new name is trimmed; for example, " RCP0012NEW " becomes "RCP0012NEW".
			// rcpid is sent untrimmed.
			string newrcpid = txtNewRcp.Text.Trim();

			if (this.cbBlock.SelectedIndex == 0)
			{
				ei = s15f5_class.send(rcpid,
										newrcpid,
										ref errinfo5,
										cback_s15f5,	// コールバックメソッド指定
										1505);	// ユーザパラメーター指定
				if (ei < 0)
				{
					errinfo5.Dispose();
				}
				this.OutLog("  send_class.send s15f5 ei = " + ei.ToString());
				this.OutLog("    rcpid = " + s15f5_class.rcpid);
			}
			else
			{
				// In this mode the result is not logged; the reply is shown only when it is 0.
				ei = s15f5_class.send_wait(rcpid, newrcpid, ref errinfo5);
				if (ei == 0)
				{
					disp_rcp_info.disp_DshS15Rsp(6, ref errinfo5);
					errinfo5.Dispose();
				}
			}
			s15f5_class.Dispose();
			return;
		}

		private void btnS15F7_Click(object sender, System.EventArgs e)
		{
			// シーケンス9.3.2.7
			int ei;

			DshEngClass.DshS15F7Send s15f7_class = new DshEngClass.DshS15F7Send();
			errinfo7 = new DshEngClass.DshS15Rsp(0);

			string rcpid = cbId.Text;

			if (this.cbBlock.SelectedIndex == 0)
			{
				ei = s15f7_class.send(rcpid,
										ref	errinfo7,
										cback_s15f7,	// コールバックメソッド指定
										1507);	// ユーザパラメーター指定

				if (ei < 0)
				{
					errinfo7.Dispose();
				}
				this.OutLog("  send_class.send s15f7() ei = " + ei.ToString());
				this.OutLog("    rcpid = " + rcpid);
			}
			else
			{
				ei = s15f7_class.send_wait(rcpid, ref errinfo7);
				if (ei == 0)
				{
					disp_rcp_info.disp_DshS15Rsp(8, ref errinfo7);
					// rmspace is read before Dispose below, the same order callback_S15F7 uses.
					this.OutLog("    rmspace   = " + errinfo7.rmspace.ToString());
					errinfo7.Dispose();
				}
			}
			s15f7_class.Dispose();
			return;
		}

		private void btnS15F9_Click(object sender, System.EventArgs e)
		{
			// シーケンス9.3.2.9
			int ei;
			DshEngClass.DshS15F9Send s15f9_class = new DshEngClass.DshS15F9Send();

			errinfo9 = new DshEngClass.DshS15Rsp(0);

			string rcpid = cbId.Text;

			if (this.cbBlock.SelectedIndex == 0)
			{
				ei = s15f9_class.send(rcpid,
										ref errinfo9,
										cback_s15f9,	// コールバックメソッド指定
										1509);		// ユーザパラメーター指定
				if (ei < 0)
				{
					errinfo9.Dispose();
				}
				this.OutLog("  send_class.send_s15f9() ei = " + ei.ToString());
				this.OutLog("    rcpid = " + rcpid);
			}
			else
			{
				ei = s15f9_class.send_wait(rcpid, ref errinfo9);
				if (ei == 0)
				{
					// Function number 10, matching callback_S15F9.
					disp_rcp_info.disp_DshS15Rsp(10, ref errinfo9);
					errinfo9.Dispose();
				}
			}
			s15f9_class.Dispose();
			return;
		}

		private void btnS15F13_Click(object sender, System.EventArgs e)
		{
			// シーケンス9.3.2.13
			int ei;
			// The recipe is loaded fresh by the chosen ID, and the field rcp_class is left untouched.
			DshEngClass.DshRecipe rcp = new DshEngClass.DshRecipe(cbId.Text);

			// get() with no argument uses the ID given to the constructor above.
			ei = rcp.get();
			// A negative result stops here, before the response object or sender is created.
			if (ei < 0)
			{
				this.OutLog("  !! rcp " + cbId.Text + " information not got");
				return;
			}

			errinfo13 = new DshEngClass.DshS15Rsp(0);

			// The message is built from the recipe just read, so the recipe must be fetched
			// successfully before this line.
			DshEngClass.DshS15F13Send s15f13_class = new DshEngClass.DshS15F13Send(0, ref rcp);

			if (this.cbBlock.SelectedIndex == 0)
			{
				// The recipe ID is not passed here, because the sender was built from rcp.
				ei = s15f13_class.send_s15f13(ref	errinfo13,
												cback_s15f13,	// コールバックメソッド指定
												1513);	// ユーザパラメーター指定
				this.OutLog("  send_class.send_s15f13() ei = " + ei.ToString());
				if (ei < 0)
				{
					errinfo13.Dispose();
					btnS15F13.Enabled = true;
					this.OutLog("    ! ﾚｼﾋﾟ情報を送信できませんでした。");
				}
			}
			else
			{
				ei = s15f13_class.send_wait(ref errinfo13);
				this.OutLog("  S15F13 send_wait(block mode) ei=" + ei.ToString());
				if (ei == 0)
				{
					disp_rcp_info.disp_DshS15Rsp(14, ref errinfo13);
					errinfo13.Dispose();
				}
			}
			s15f13_class.Dispose();
			// rcp is disposed only after s15f13_class, which was constructed with a reference to
			// it.
			rcp.Dispose();
			return;
		}

		private void btnS15F17_Click(object sender, System.EventArgs e)
		{
			// シーケンス9.3.2.17
			int ei;

			DshEngClass.DshS15F17Send s15f17_class = new DshEngClass.DshS15F17Send();

			// Built without the 0 argument that the DshS15Rsp responses take.
			errinfo17 = new DshEngClass.DshRcpS15F18Rsp();

			string rcpid = cbId.Text;

			// Base-10 parse. Empty or non-digit text throws FormatException before anything is
			// sent.
			int seccode = System.Convert.ToInt32(this.txtSecCode.Text, 10);

			if (this.cbBlock.SelectedIndex == 0)
			{
				// seccode is the number parsed above; for example, the default text "1" sends 1.
				ei = s15f17_class.send(rcpid,
										seccode,
										ref errinfo17,
										cback_s15f17,	// コールバックメソッド指定
										1517);	// ユーザパラメーター指定
				this.OutLog("  send_class.send_s15f17() ei = " + ei.ToString());
				if (ei < 0)
				{
					errinfo17.Dispose();
				}
				this.OutLog("    rcpid = " + rcpid);
			}
			else
			{
				ei = s15f17_class.send_wait(rcpid, seccode, ref errinfo17);
				if (ei == 0)
				{
					// The same display callback_S15F17 does, run inline for block mode.
					disp_rcp_info.disp_DshRcpS15F18Rsp(ref errinfo17);
					errinfo17.Dispose();
				}
			}
			s15f17_class.Dispose();
			return;
		}

		//*************************************************************************
		// 画面からクラスにセット
		//*************************************************************************

		private int
			set_rcpinfo()
		{
			// ﾚｼﾋﾟﾊﾟﾗﾒｰﾀの設定
			rcp_class.rcpbody = txtRcpBody.Text;
			// Called after rcpbody is assigned and before both add_attr calls.
			rcp_class.clear();
			// Each call passes one name/value pair from the screen. With the defaults, the pairs
			// are rcppara1=54321 and rcppara2=12345.
			rcp_class.add_attr(txtParaN1.Text, txtParaV1.Text);
			rcp_class.add_attr(txtParaN2.Text, txtParaV2.Text);

			// Returns 0 unconditionally, so btnSetInfo_Click always goes on to rcp_class.set().
			return 0;
		}

		private void btnRefresh_Click(object sender, System.EventArgs e)
		{
			// Re-reads the engine list, so the selection jumps back to index 0.
			this.setup_list();
		}

		/// <summary>
		/// This is the handler wired to btnDelIno. Unlike btnDelIno_Click, it neither logs the
		/// result nor reloads the list, so the deleted ID stays in cbId until a refresh.
		/// </summary>
		private void btnDelIno_Click_1(object sender, System.EventArgs e)
		{
			if (cbId.SelectedIndex < 0)
			{
				this.OutLog("!! rcpid invalid");
				return;
			}
			rcp_class.delete(id_list[cbId.SelectedIndex]);
		}
	}
}
