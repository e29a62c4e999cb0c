/*
 * Provides a test window that drives a DshEngClass.DshCar engine object (obj_info) and writes
 * every result to the main window's log. On load it attaches to its formMain owner, builds 25 slot
 * text boxes and fills the ID combo from get_id_list; selecting an ID loads that record into the
 * fields through refresh_val and disp_info. Record buttons call alloc_id, get, delete or set on
 * obj_info, and set is fed by setup_car_info, which calls init_set and then adds one slot per
 * counted box. The single-property buttons only assign or read obj_info fields and echo them.
 * obj_info is shared by every handler, replaced in btnSetInfo_Click and disposed when the form
 * closes.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace PrinoRix
{
	/// <summary>
	/// Test window for carrier records. Every result goes to the main window's log, and the slot
	/// boxes are built in code rather than by the designer.
	/// </summary>
	public class formCAR : System.Windows.Forms.Form
	{

		/// <summary>
		/// Upper bound on carrier IDs fetched per list call; it sizes both id_list and name_list.
		/// </summary>
		private const int MAX_ID = 256;
		/// <summary>
		/// Sizes car_slot_id and slot_text_blk, so any slot index used on them must stay below 25.
		/// </summary>
		private const int MAX_SLOT = 25;

		internal System.Windows.Forms.TextBox txtSlotPos;
		internal System.Windows.Forms.Label label12;
		internal System.Windows.Forms.Label label11;
		internal System.Windows.Forms.Button btnQuit;
		internal System.Windows.Forms.Button btnGetAccStatus;
		internal System.Windows.Forms.Button btnSetAccStatus;
		internal System.Windows.Forms.Button btnGetSlotMap;
		internal System.Windows.Forms.Button btnSetSlotMap;
		internal System.Windows.Forms.Button btnGetUsage;
		internal System.Windows.Forms.Button btnSetUsage;
		internal System.Windows.Forms.Button btnGetLocation;
		internal System.Windows.Forms.Button btnSetLocation;
		internal System.Windows.Forms.Button btnGetMapStatus;
		internal System.Windows.Forms.Button btnSetMapStatus;
		internal System.Windows.Forms.Button btnGetState;
		internal System.Windows.Forms.Button btnSetIdState;
		internal System.Windows.Forms.Button btnDelIno;
		internal System.Windows.Forms.Button btnGetInfo;
		internal System.Windows.Forms.Button btnSetInfo;
		internal System.Windows.Forms.Button btnAlloc;
		internal System.Windows.Forms.Button btnGetList;
		internal System.Windows.Forms.ComboBox cbId;
		internal System.Windows.Forms.Label label1;
		internal System.Windows.Forms.Label label2;
		internal System.Windows.Forms.Label label4;
		internal System.Windows.Forms.Label label5;
		internal System.Windows.Forms.Label label6;
		internal System.Windows.Forms.Label label7;
		internal System.Windows.Forms.Label label10;
		internal System.Windows.Forms.Label label9;
		internal System.Windows.Forms.Label label8;
		internal System.Windows.Forms.TextBox txtIdStatus;
		internal System.Windows.Forms.TextBox txtMapStatus;
		internal System.Windows.Forms.TextBox txtAccStatus;
		internal System.Windows.Forms.TextBox txtLocation;
		internal System.Windows.Forms.TextBox txtUsage;
		internal System.Windows.Forms.TextBox txtSlotCount;
		internal System.Windows.Forms.TextBox txtMid;
		internal System.Windows.Forms.TextBox txtSubstid;
		private System.Windows.Forms.GroupBox groupBox1;

		/// <summary>
		/// Only the first id_count entries are read after get_id_list fills these arrays.
		/// </summary>
		private string[] id_list = new string[MAX_ID];
		private string[] name_list = new string[MAX_ID];
		private formMain fm;
		/// <summary>
		/// Holds the count from the last get_id_list call; refresh_val treats 0 as having no record
		/// to load.
		/// </summary>
		private int id_count;
		/// <summary>
		/// Holds the one engine object that every handler reads and writes.
		/// </summary>
		private DshEngClass.DshCar obj_info;
		/// <summary>
		/// Holds the integers parsed from slot_text_blk by set_slot_id, indexed like the boxes.
		/// </summary>
		private int[] car_slot_id = new int[MAX_SLOT];
		/// <summary>
		/// These boxes are added straight to the form rather than to groupBox1, so their locations
		/// are measured from the form's client area.
		/// </summary>
		private TextBox[] slot_text_blk = new TextBox[MAX_SLOT];

		public formCAR()
		{
			InitializeComponent();
		}

		private void formCAR_Load(object sender, System.EventArgs e)
		{
			// Owner must be a formMain. A different owner type throws on the cast, and no owner
			// leaves fm null so the next line throws.
			fm = (formMain)Owner;
			// Docks this window against the main window's right edge. For example, a main window
			// with Left 100 and Width 400 puts this form at Left 500.
			this.Top = 0;
			this.Left = fm.Left + fm.Width;
			// Needs an engine object before setup_list, which calls get_id_list on it.
			obj_info = new DshEngClass.DshCar(" ");
			// Builds the slot boxes first, because setup_slotid and refresh_val index into
			// slot_text_blk.
			init_slot_text();
			setup_list();
			setup_slotid();
			refresh_val();
		}

		private void formCAR_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
		{
			// Re-enables the main window's button and clears this form's entry so the main window
			// can open it again.
			obj_info.Dispose();
			fm.btnCar.Enabled = true;
			class_form_info.reset_form_info(class_form_info.FX_CAR);
		}

		private void btnQuit_Click(object sender, System.EventArgs e)
		{
			this.Close();
		}

		private void setup_list()
		{
			id_count = obj_info.get_id_list(id_list, name_list, MAX_ID);
			cbId.Items.Clear();
			cbId.Text = "----";
			// With no IDs the combo keeps "----" and nothing is selected, so SelectedIndexChanged
			// never fires.
			if (id_count > 0) {
				for (int i = 0; i < id_count; i++) {
					cbId.Items.Add(id_list[i]);
				}
				// Items.Clear left the selection at -1, so this always raises SelectedIndexChanged
				// and loads the first record through refresh_val.
				cbId.SelectedIndex = 0;
			}
		}

		/// <summary>
		/// Appends a newline and writes through the static formMain.fm, not through the fm field
		/// set at load.
		/// </summary>
		void OutLog(string str)
		{
			formMain.fm.OutLog(str + "\n");
		}

		public void disp_obj_info()
		{
			disp_car_info.disp_DshCar(ref obj_info);
			OutLog("");
		}

		private void btnAlloc_Click(object sender, System.EventArgs e)
		{
			string cid = "";
			// Any nonzero result from the dialog ends the handler before anything is allocated.
			int ei = DshFormLib.Dlg.DlgBox("Allocate CARID ",
				"AllocateするCARIDを入力してください。",
				"CARID001",
				ref cid);
			if (ei != 0) {
				return;
			}
			// The result is only logged, and the list is reloaded whether allocation worked or
			// not.
			ei = obj_info.alloc_id(cid);
			OutLog("  obj_info.alloc_id() ei = " + ei.ToString());
			setup_list();
			// Selects the new ID if the refreshed list contains it. Otherwise the first entry
			// stays selected.
			for (int index = 0; index < id_count; index++) {
				// The typed ID must match a listed entry exactly, because == compares strings
				// ordinally.
				if (id_list[index] == cid) {
					cbId.SelectedIndex = index;
					return;
				}
			}
		}

		private void btnGetList_Click(object sender, System.EventArgs e)
		{
			// Fetches and logs the list, and setup_list then fetches it again to rebuild the
			// combo, which reselects the first entry.
			id_count = obj_info.get_id_list(id_list, name_list, MAX_ID);
			OutLog("  GetList() id_count = " + id_count.ToString());
			for (int i = 0; i < id_count; i++) {
				OutLog("   " + DshEngClass.DshLib.LeftPad(i.ToString(), 3) + ". = " + id_list[i] + "\n");
			}
			setup_list();
		}

		private void btnSetInfo_Click(object sender, System.EventArgs e)
		{
			// Replaces obj_info with a new object for the typed ID before filling it from the
			// form.
			obj_info.Dispose();
			// cbId.Text may be typed by hand, so the new object can name an ID that is not in the
			// list.
			obj_info = new DshEngClass.DshCar(cbId.Text);
			int ei = setup_car_info();
			if (ei != 0) {
				return;
			}
			// set runs only after setup_car_info has filled obj_info from every field on the form.
			ei = obj_info.set();
			OutLog("  obj_info.set()  ei=" + ei.ToString());
			disp_obj_info();
		}

		private void btnGetInfo_Click(object sender, System.EventArgs e)
		{
			// On success the fields are redrawn from the freshly loaded obj_info.
			int ei = obj_info.get(cbId.Text);
			OutLog("  obj_info.get()  carid = " + cbId.Text + "  ei=" + ei.ToString());
			if (ei == 0) {
				disp_obj_info();
				refresh_val();
			}
		}

		private void btnDelIno_Click(object sender, System.EventArgs e)
		{
			int ei = obj_info.delete(cbId.Text);
			OutLog("  obj_info.delete()  ei=" + ei.ToString());
			// Reloading the list moves the selection to the first remaining ID, or leaves "----"
			// if none remain.
			setup_list();
		}

		private void btnSetIdState_Click(object sender, System.EventArgs e)
		{
			// Convert.ToInt32 throws on empty or non-numeric text. No set() call follows, so only
			// btnSetInfo passes values to set.
			obj_info.id_status = Convert.ToInt32(txtIdStatus.Text);
			OutLog("  obj_info.id_status = " + obj_info.id_status.ToString());
		}

		private void btnGetState_Click(object sender, System.EventArgs e)
		{
			OutLog("  obj_info.id_status");
			OutLog("    IdStatus = " + obj_info.id_status.ToString());
		}

		private void btnSetMapStatus_Click(object sender, System.EventArgs e)
		{
			obj_info.map_status = Convert.ToInt32(txtMapStatus.Text);
			OutLog("  obj_info.map_status = " + obj_info.map_status.ToString());
		}

		private void btnGetMapStatus_Click(object sender, System.EventArgs e)
		{
			OutLog("  obj_info.map_status");
			OutLog("    MapStatus = " + obj_info.map_status.ToString());
		}

		private void btnSetAccStatus_Click(object sender, System.EventArgs e)
		{
			obj_info.acc_status = Convert.ToInt32(txtAccStatus.Text);
			OutLog("  obj_acc_status = " + obj_info.acc_status.ToString());
		}

		private void btnGetAccStatus_Click(object sender, System.EventArgs e)
		{
			OutLog("  obj_info.acc_status");
			OutLog("    AccessStatus = " + obj_info.acc_status.ToString());
		}

		private void btnSetLocation_Click(object sender, System.EventArgs e)
		{
			// setup_car_info reads txtLocation on its own, for both the car and each slot, so this
			// assignment does not feed it.
			obj_info.location = txtLocation.Text;
			OutLog("  obj_info.location = " + obj_info.location);
		}

		private void btnGetLocation_Click(object sender, System.EventArgs e)
		{
			OutLog("  obj_info.locatin");
			OutLog("    location = " + obj_info.location);
		}

		private void btnSetUsage_Click(object sender, System.EventArgs e)
		{
			obj_info.usage = txtUsage.Text;
			OutLog("  obj_info.usage = " + obj_info.usage);
		}

		private void btnGetUsage_Click(object sender, System.EventArgs e)
		{
			OutLog("  obj_info.usage");
			OutLog("    usage    = " + obj_info.usage);
		}

		private void btnSetSlotMap_Click(object sender, System.EventArgs e)
		{
			// get_slot_id has already logged the error when it returns -1.
			int pos = get_slot_id();
			if (pos == -1) {
				return;
			}
			// Parses all 25 boxes, so a bad box anywhere throws even though only box pos is used.
			set_slot_id();
			// Box pos and slot_list[pos] share the same zero-based index. For example, pos 0 takes
			// the first box.
			obj_info.slot_list[pos].id = car_slot_id[pos];
			disp_car_info.disp_slot_info(pos, ref obj_info.slot_list[pos]);
		}

		private void btnGetSlotMap_Click(object sender, System.EventArgs e)
		{
			int pos = get_slot_id();
			if (pos == -1) {
				return;
			}
			OutLog("  obj_info.slot_list[" + pos.ToString() + "]");
			disp_car_info.disp_slot_info(pos, ref obj_info.slot_list[pos]);
		}

		private void btnSetContent_Click(object sender, System.EventArgs e)
		{
		}

		private void btnGetContent_Click(object sender, System.EventArgs e)
		{
		}

		private int setup_car_info()
		{
			// Empty or non-numeric text throws FormatException here, before obj_info is touched.
			int slot_count = System.Convert.ToInt32(txtSlotCount.Text);
			// A count outside 1..25 becomes 25 and is written back to the box. Non-numeric text
			// throws FormatException.
			if ((slot_count <= 0) || (slot_count > MAX_SLOT)) {
				slot_count = MAX_SLOT;
				txtSlotCount.Text = slot_count.ToString();
			}
			// Parses all 25 slot boxes, even when slot_count is smaller, so each must hold an
			// integer.
			set_slot_id();
			// The capacity passed to init_set is always 25, whatever slot_count is.
			int max_slot = MAX_SLOT;
			string usage = txtUsage.Text;
			string location = txtLocation.Text;
			int map_status = Convert.ToInt32(txtMapStatus.Text);
			int id_status = Convert.ToInt32(txtIdStatus.Text);
			int acc_status = Convert.ToInt32(txtAccStatus.Text);

			obj_info.init_set(cbId.Text,
								max_slot,
								usage,
								map_status,
								id_status,
								acc_status,
								location);
			// Only the first slot_count slots are added, and all of them share the form's SubstId,
			// Mid and Location.
			for (int index = 0; index < slot_count; index++) {
				// Each slot takes its id from car_slot_id, so box index k becomes slot k.
				DshEngClass.DshCarSlot slot = new DshEngClass.DshCarSlot(
						car_slot_id[index],
						txtSubstid.Text,
						txtMid.Text,
						txtLocation.Text);
				obj_info.add(slot);
			}
			// Returns 0 on every path. Bad input surfaces as an exception instead.
			return 0;
		}
		private void setup_slotid()
		{
			// Resets the boxes to 1..25. At load this runs before refresh_val, so boxes beyond a
			// record's slot_count show these defaults.
			for (int index = 0; index < MAX_SLOT; index++) {
				slot_text_blk[index].Text = (index + 1).ToString();
			}
		}
		private void init_slot_text()
		{
			for (int index = 0; index < MAX_SLOT; index++) {
				Point pos = new Point();
				slot_text_blk[index] = new TextBox();
				this.Controls.Add(slot_text_blk[index]);
				slot_text_blk[index].Name = "txtSlot_" + (index + 1).ToString();
				slot_text_blk[index].Text = (index + 1).ToString();
				slot_text_blk[index].Width = 32;
				int column = index / 10;
				int row = index % 10;
				// Ten boxes per column. For example, index 12 gives column 1, row 2, at X = 237 +
				// 40 = 277 and Y = 190 + 48 = 238.
				pos.X = 237 + (column * 40);
				pos.Y = 190 + (row * 24);
				slot_text_blk[index].Location = pos;
				slot_text_blk[index].TextAlign = HorizontalAlignment.Right;
			}
		}
		private void set_slot_id()
		{
			for (int index = 0; index < MAX_SLOT; index++) {
				car_slot_id[index] = System.Convert.ToInt32(slot_text_blk[index].Text);
			}
		}

		int get_slot_id()
		{
			// Parses as base 10. Empty or non-numeric text throws before the range check.
			int pos = System.Convert.ToInt32(txtSlotPos.Text, 10);
			// The index is zero-based and checked against the loaded object's slot_count. -1 tells
			// callers the index was rejected.
			if ((pos < 0) || (pos >= obj_info.slot_count)) {
				OutLog(" !! slot pos error(0-24) \n");
				pos = -1;
			}
			return pos;
		}

		/// <summary>
		/// This also fires when the code sets SelectedIndex, as setup_list and btnAlloc_Click do.
		/// </summary>
		private void cbId_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			refresh_val();
		}

		private void refresh_val()
		{
			// Skips the lookup while the combo only shows "----".
			if (id_count == 0) {
				return;
			}
			// After a selection, cbId.Text holds the selected item.
			string carId = cbId.Text;
			int ei = obj_info.get(carId);
			// Only a negative result counts as failure here, whereas btnGetInfo redraws only on 0.
			// On failure the fields keep their old values.
			if (ei < 0) {
				return;
			}
			disp_info(obj_info);
		}
		/// <summary>
		/// Copies a record into the fields. It leaves txtMid and txtSubstid untouched, so they keep
		/// whatever was typed.
		/// </summary>
		public void disp_info(DshEngClass.DshCar info)
		{
			txtUsage.Text = info.usage;
			txtIdStatus.Text = info.id_status.ToString();
			txtAccStatus.Text = info.acc_status.ToString();
			txtMapStatus.Text = info.map_status.ToString();
			txtSlotCount.Text = info.slot_count.ToString();
			txtLocation.Text = info.location;
			if (info.slot_count > 0) {
				// slot_count must not exceed 25. Boxes past slot_count keep their earlier text.
				for (int index = 0; index < info.slot_count; index++) {
					// Writes each slot's id into the matching box, so box 0 shows slot_list[0].id.
					slot_text_blk[index].Text = info.slot_list[index].id.ToString();
				}
			}
		}

		private System.ComponentModel.IContainer components;

		/// <summary>
		/// Frees only the designer container. obj_info is disposed in formCAR_FormClosing, not
		/// here.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing) {
				if (components != null) {
					components.Dispose();
				}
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
			this.txtSlotPos = new System.Windows.Forms.TextBox();
			this.label12 = new System.Windows.Forms.Label();
			this.label11 = new System.Windows.Forms.Label();
			this.btnQuit = new System.Windows.Forms.Button();
			this.btnGetAccStatus = new System.Windows.Forms.Button();
			this.btnSetAccStatus = new System.Windows.Forms.Button();
			this.btnGetSlotMap = new System.Windows.Forms.Button();
			this.btnSetSlotMap = new System.Windows.Forms.Button();
			this.btnGetUsage = new System.Windows.Forms.Button();
			this.btnSetUsage = new System.Windows.Forms.Button();
			this.btnGetLocation = new System.Windows.Forms.Button();
			this.btnSetLocation = new System.Windows.Forms.Button();
			this.btnGetMapStatus = new System.Windows.Forms.Button();
			this.btnSetMapStatus = new System.Windows.Forms.Button();
			this.btnGetState = new System.Windows.Forms.Button();
			this.btnSetIdState = new System.Windows.Forms.Button();
			this.btnDelIno = new System.Windows.Forms.Button();
			this.btnGetInfo = new System.Windows.Forms.Button();
			this.btnSetInfo = new System.Windows.Forms.Button();
			this.btnAlloc = new System.Windows.Forms.Button();
			this.btnGetList = new System.Windows.Forms.Button();
			this.cbId = new System.Windows.Forms.ComboBox();
			this.label1 = new System.Windows.Forms.Label();
			this.label2 = new System.Windows.Forms.Label();
			this.label4 = new System.Windows.Forms.Label();
			this.label5 = new System.Windows.Forms.Label();
			this.label6 = new System.Windows.Forms.Label();
			this.label7 = new System.Windows.Forms.Label();
			this.label10 = new System.Windows.Forms.Label();
			this.label9 = new System.Windows.Forms.Label();
			this.label8 = new System.Windows.Forms.Label();
			this.txtIdStatus = new System.Windows.Forms.TextBox();
			this.txtMapStatus = new System.Windows.Forms.TextBox();
			this.txtAccStatus = new System.Windows.Forms.TextBox();
			this.txtLocation = new System.Windows.Forms.TextBox();
			this.txtUsage = new System.Windows.Forms.TextBox();
			this.txtSlotCount = new System.Windows.Forms.TextBox();
			this.txtMid = new System.Windows.Forms.TextBox();
			this.txtSubstid = new System.Windows.Forms.TextBox();
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.groupBox1.SuspendLayout();
			this.SuspendLayout();
			// 
			// txtSlotPos
			// 
			this.txtSlotPos.Location = new System.Drawing.Point(112, 482);
			this.txtSlotPos.Name = "txtSlotPos";
			this.txtSlotPos.Size = new System.Drawing.Size(32, 19);
			this.txtSlotPos.TabIndex = 387;
			this.txtSlotPos.Text = "0";
			this.txtSlotPos.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			// 
			// label12
			// 
			this.label12.Location = new System.Drawing.Point(16, 482);
			this.label12.Name = "label12";
			this.label12.Size = new System.Drawing.Size(96, 16);
			this.label12.TabIndex = 386;
			this.label12.Text = "slot pos(1,2...,25)";
			// 
			// label11
			// 
			this.label11.Location = new System.Drawing.Point(273, 174);
			this.label11.Name = "label11";
			this.label11.Size = new System.Drawing.Size(40, 16);
			this.label11.TabIndex = 385;
			this.label11.Text = "slot id";
			// 
			// btnQuit
			// 
			this.btnQuit.Location = new System.Drawing.Point(300, 482);
			this.btnQuit.Name = "btnQuit";
			this.btnQuit.Size = new System.Drawing.Size(48, 24);
			this.btnQuit.TabIndex = 384;
			this.btnQuit.Text = "閉じる";
			this.btnQuit.Click += new System.EventHandler(this.btnQuit_Click);
			// 
			// btnGetAccStatus
			// 
			this.btnGetAccStatus.Location = new System.Drawing.Point(120, 398);
			this.btnGetAccStatus.Name = "btnGetAccStatus";
			this.btnGetAccStatus.Size = new System.Drawing.Size(104, 23);
			this.btnGetAccStatus.TabIndex = 353;
			this.btnGetAccStatus.Text = "AccStatus取得";
			this.btnGetAccStatus.Click += new System.EventHandler(this.btnGetAccStatus_Click);
			// 
			// btnSetAccStatus
			// 
			this.btnSetAccStatus.Location = new System.Drawing.Point(8, 398);
			this.btnSetAccStatus.Name = "btnSetAccStatus";
			this.btnSetAccStatus.Size = new System.Drawing.Size(104, 23);
			this.btnSetAccStatus.TabIndex = 351;
			this.btnSetAccStatus.Text = "AccStatus設定";
			this.btnSetAccStatus.Click += new System.EventHandler(this.btnSetAccStatus_Click);
			// 
			// btnGetSlotMap
			// 
			this.btnGetSlotMap.Location = new System.Drawing.Point(120, 438);
			this.btnGetSlotMap.Name = "btnGetSlotMap";
			this.btnGetSlotMap.Size = new System.Drawing.Size(104, 23);
			this.btnGetSlotMap.TabIndex = 349;
			this.btnGetSlotMap.Text = "SlotMap取得";
			this.btnGetSlotMap.Click += new System.EventHandler(this.btnGetSlotMap_Click);
			// 
			// btnSetSlotMap
			// 
			this.btnSetSlotMap.Location = new System.Drawing.Point(8, 438);
			this.btnSetSlotMap.Name = "btnSetSlotMap";
			this.btnSetSlotMap.Size = new System.Drawing.Size(104, 23);
			this.btnSetSlotMap.TabIndex = 347;
			this.btnSetSlotMap.Text = "SlotMap設定";
			this.btnSetSlotMap.Click += new System.EventHandler(this.btnSetSlotMap_Click);
			// 
			// btnGetUsage
			// 
			this.btnGetUsage.Location = new System.Drawing.Point(120, 365);
			this.btnGetUsage.Name = "btnGetUsage";
			this.btnGetUsage.Size = new System.Drawing.Size(104, 23);
			this.btnGetUsage.TabIndex = 345;
			this.btnGetUsage.Text = "Usage取得";
			this.btnGetUsage.Click += new System.EventHandler(this.btnGetUsage_Click);
			// 
			// btnSetUsage
			// 
			this.btnSetUsage.Location = new System.Drawing.Point(8, 365);
			this.btnSetUsage.Name = "btnSetUsage";
			this.btnSetUsage.Size = new System.Drawing.Size(104, 23);
			this.btnSetUsage.TabIndex = 343;
			this.btnSetUsage.Text = "Usage設定";
			this.btnSetUsage.Click += new System.EventHandler(this.btnSetUsage_Click);
			// 
			// btnGetLocation
			// 
			this.btnGetLocation.Location = new System.Drawing.Point(120, 334);
			this.btnGetLocation.Name = "btnGetLocation";
			this.btnGetLocation.Size = new System.Drawing.Size(104, 23);
			this.btnGetLocation.TabIndex = 341;
			this.btnGetLocation.Text = "Location取得";
			this.btnGetLocation.Click += new System.EventHandler(this.btnGetLocation_Click);
			// 
			// btnSetLocation
			// 
			this.btnSetLocation.Location = new System.Drawing.Point(8, 334);
			this.btnSetLocation.Name = "btnSetLocation";
			this.btnSetLocation.Size = new System.Drawing.Size(104, 23);
			this.btnSetLocation.TabIndex = 339;
			this.btnSetLocation.Text = "Location設定";
			this.btnSetLocation.Click += new System.EventHandler(this.btnSetLocation_Click);
			// 
			// btnGetMapStatus
			// 
			this.btnGetMapStatus.Location = new System.Drawing.Point(120, 302);
			this.btnGetMapStatus.Name = "btnGetMapStatus";
			this.btnGetMapStatus.Size = new System.Drawing.Size(104, 23);
			this.btnGetMapStatus.TabIndex = 337;
			this.btnGetMapStatus.Text = "MapStatus取得";
			this.btnGetMapStatus.Click += new System.EventHandler(this.btnGetMapStatus_Click);
			// 
			// btnSetMapStatus
			// 
			this.btnSetMapStatus.Location = new System.Drawing.Point(8, 302);
			this.btnSetMapStatus.Name = "btnSetMapStatus";
			this.btnSetMapStatus.Size = new System.Drawing.Size(104, 23);
			this.btnSetMapStatus.TabIndex = 335;
			this.btnSetMapStatus.Text = "MapStatus設定";
			this.btnSetMapStatus.Click += new System.EventHandler(this.btnSetMapStatus_Click);
			// 
			// btnGetState
			// 
			this.btnGetState.Location = new System.Drawing.Point(120, 270);
			this.btnGetState.Name = "btnGetState";
			this.btnGetState.Size = new System.Drawing.Size(104, 23);
			this.btnGetState.TabIndex = 333;
			this.btnGetState.Text = "IdStatus取得";
			this.btnGetState.Click += new System.EventHandler(this.btnGetState_Click);
			// 
			// btnSetIdState
			// 
			this.btnSetIdState.Location = new System.Drawing.Point(8, 270);
			this.btnSetIdState.Name = "btnSetIdState";
			this.btnSetIdState.Size = new System.Drawing.Size(104, 23);
			this.btnSetIdState.TabIndex = 331;
			this.btnSetIdState.Text = "IdStatus設定";
			this.btnSetIdState.Click += new System.EventHandler(this.btnSetIdState_Click);
			// 
			// btnDelIno
			// 
			this.btnDelIno.Location = new System.Drawing.Point(8, 238);
			this.btnDelIno.Name = "btnDelIno";
			this.btnDelIno.Size = new System.Drawing.Size(104, 23);
			this.btnDelIno.TabIndex = 329;
			this.btnDelIno.Text = "ｷｬﾘｱID削除";
			this.btnDelIno.Click += new System.EventHandler(this.btnDelIno_Click);
			// 
			// btnGetInfo
			// 
			this.btnGetInfo.Location = new System.Drawing.Point(120, 206);
			this.btnGetInfo.Name = "btnGetInfo";
			this.btnGetInfo.Size = new System.Drawing.Size(104, 23);
			this.btnGetInfo.TabIndex = 327;
			this.btnGetInfo.Text = "ｷｬﾘｱ情報取得";
			this.btnGetInfo.Click += new System.EventHandler(this.btnGetInfo_Click);
			// 
			// btnSetInfo
			// 
			this.btnSetInfo.Location = new System.Drawing.Point(8, 206);
			this.btnSetInfo.Name = "btnSetInfo";
			this.btnSetInfo.Size = new System.Drawing.Size(104, 23);
			this.btnSetInfo.TabIndex = 325;
			this.btnSetInfo.Text = "ｷｬﾘｱ情報設定";
			this.btnSetInfo.Click += new System.EventHandler(this.btnSetInfo_Click);
			// 
			// btnAlloc
			// 
			this.btnAlloc.Location = new System.Drawing.Point(8, 174);
			this.btnAlloc.Name = "btnAlloc";
			this.btnAlloc.Size = new System.Drawing.Size(104, 24);
			this.btnAlloc.TabIndex = 324;
			this.btnAlloc.Text = "新規ID割り当て";
			this.btnAlloc.Click += new System.EventHandler(this.btnAlloc_Click);
			// 
			// btnGetList
			// 
			this.btnGetList.Location = new System.Drawing.Point(120, 174);
			this.btnGetList.Name = "btnGetList";
			this.btnGetList.Size = new System.Drawing.Size(104, 23);
			this.btnGetList.TabIndex = 323;
			this.btnGetList.Text = "IDﾘｽﾄ表示";
			this.btnGetList.Click += new System.EventHandler(this.btnGetList_Click);
			// 
			// cbId
			// 
			this.cbId.Location = new System.Drawing.Point(64, 6);
			this.cbId.Name = "cbId";
			this.cbId.Size = new System.Drawing.Size(152, 20);
			this.cbId.TabIndex = 304;
			this.cbId.Text = "comboBox1";
			this.cbId.SelectedIndexChanged += new System.EventHandler(this.cbId_SelectedIndexChanged);
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(7, 6);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(64, 16);
			this.label1.TabIndex = 303;
			this.label1.Text = "CarID選択";
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(13, 18);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(48, 16);
			this.label2.TabIndex = 323;
			this.label2.Text = "IdStatus";
			// 
			// label4
			// 
			this.label4.Location = new System.Drawing.Point(165, 18);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(64, 16);
			this.label4.TabIndex = 325;
			this.label4.Text = "MapStatus";
			// 
			// label5
			// 
			this.label5.Location = new System.Drawing.Point(13, 42);
			this.label5.Name = "label5";
			this.label5.Size = new System.Drawing.Size(64, 16);
			this.label5.TabIndex = 327;
			this.label5.Text = "AccStatus";
			// 
			// label6
			// 
			this.label6.Location = new System.Drawing.Point(165, 70);
			this.label6.Name = "label6";
			this.label6.Size = new System.Drawing.Size(56, 16);
			this.label6.TabIndex = 329;
			this.label6.Text = "Location";
			// 
			// label7
			// 
			this.label7.Location = new System.Drawing.Point(15, 67);
			this.label7.Name = "label7";
			this.label7.Size = new System.Drawing.Size(48, 16);
			this.label7.TabIndex = 331;
			this.label7.Text = "Usage";
			// 
			// label10
			// 
			this.label10.Location = new System.Drawing.Point(13, 116);
			this.label10.Name = "label10";
			this.label10.Size = new System.Drawing.Size(56, 16);
			this.label10.TabIndex = 333;
			this.label10.Text = "SlotCount";
			// 
			// label9
			// 
			this.label9.Location = new System.Drawing.Point(13, 92);
			this.label9.Name = "label9";
			this.label9.Size = new System.Drawing.Size(32, 16);
			this.label9.TabIndex = 335;
			this.label9.Text = "Mid";
			// 
			// label8
			// 
			this.label8.Location = new System.Drawing.Point(165, 92);
			this.label8.Name = "label8";
			this.label8.Size = new System.Drawing.Size(64, 16);
			this.label8.TabIndex = 337;
			this.label8.Text = "SubstId";
			// 
			// txtIdStatus
			// 
			this.txtIdStatus.Location = new System.Drawing.Point(69, 18);
			this.txtIdStatus.Name = "txtIdStatus";
			this.txtIdStatus.Size = new System.Drawing.Size(80, 19);
			this.txtIdStatus.TabIndex = 324;
			this.txtIdStatus.Text = "0";
			this.txtIdStatus.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			// 
			// txtMapStatus
			// 
			this.txtMapStatus.Location = new System.Drawing.Point(221, 18);
			this.txtMapStatus.Name = "txtMapStatus";
			this.txtMapStatus.Size = new System.Drawing.Size(80, 19);
			this.txtMapStatus.TabIndex = 326;
			this.txtMapStatus.Text = "0";
			this.txtMapStatus.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			// 
			// txtAccStatus
			// 
			this.txtAccStatus.Location = new System.Drawing.Point(69, 42);
			this.txtAccStatus.Name = "txtAccStatus";
			this.txtAccStatus.Size = new System.Drawing.Size(80, 19);
			this.txtAccStatus.TabIndex = 328;
			this.txtAccStatus.Text = "0";
			this.txtAccStatus.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			// 
			// txtLocation
			// 
			this.txtLocation.Location = new System.Drawing.Point(221, 70);
			this.txtLocation.Name = "txtLocation";
			this.txtLocation.Size = new System.Drawing.Size(80, 19);
			this.txtLocation.TabIndex = 330;
			this.txtLocation.Text = "SOURCE";
			// 
			// txtUsage
			// 
			this.txtUsage.Location = new System.Drawing.Point(69, 67);
			this.txtUsage.Name = "txtUsage";
			this.txtUsage.Size = new System.Drawing.Size(80, 19);
			this.txtUsage.TabIndex = 332;
			this.txtUsage.Text = "PRODUCT";
			// 
			// txtSlotCount
			// 
			this.txtSlotCount.Location = new System.Drawing.Point(69, 116);
			this.txtSlotCount.Name = "txtSlotCount";
			this.txtSlotCount.Size = new System.Drawing.Size(80, 19);
			this.txtSlotCount.TabIndex = 334;
			this.txtSlotCount.Text = "0";
			this.txtSlotCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			// 
			// txtMid
			// 
			this.txtMid.Location = new System.Drawing.Point(69, 92);
			this.txtMid.Name = "txtMid";
			this.txtMid.Size = new System.Drawing.Size(80, 19);
			this.txtMid.TabIndex = 336;
			this.txtMid.Text = "K1234";
			// 
			// txtSubstid
			// 
			this.txtSubstid.Location = new System.Drawing.Point(221, 92);
			this.txtSubstid.Name = "txtSubstid";
			this.txtSubstid.Size = new System.Drawing.Size(80, 19);
			this.txtSubstid.TabIndex = 338;
			this.txtSubstid.Text = "K1234";
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.Add(this.txtSubstid);
			this.groupBox1.Controls.Add(this.txtMid);
			this.groupBox1.Controls.Add(this.txtSlotCount);
			this.groupBox1.Controls.Add(this.txtUsage);
			this.groupBox1.Controls.Add(this.txtLocation);
			this.groupBox1.Controls.Add(this.txtAccStatus);
			this.groupBox1.Controls.Add(this.txtMapStatus);
			this.groupBox1.Controls.Add(this.txtIdStatus);
			this.groupBox1.Controls.Add(this.label8);
			this.groupBox1.Controls.Add(this.label9);
			this.groupBox1.Controls.Add(this.label10);
			this.groupBox1.Controls.Add(this.label7);
			this.groupBox1.Controls.Add(this.label6);
			this.groupBox1.Controls.Add(this.label5);
			this.groupBox1.Controls.Add(this.label4);
			this.groupBox1.Controls.Add(this.label2);
			this.groupBox1.Location = new System.Drawing.Point(8, 29);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.Size = new System.Drawing.Size(340, 142);
			this.groupBox1.TabIndex = 388;
			this.groupBox1.TabStop = false;
			this.groupBox1.Text = "設定情報";
			// 
			// formCAR
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(358, 513);
			this.Controls.Add(this.groupBox1);
			this.Controls.Add(this.txtSlotPos);
			this.Controls.Add(this.label12);
			this.Controls.Add(this.label11);
			this.Controls.Add(this.btnQuit);
			this.Controls.Add(this.btnGetAccStatus);
			this.Controls.Add(this.btnSetAccStatus);
			this.Controls.Add(this.btnGetSlotMap);
			this.Controls.Add(this.btnSetSlotMap);
			this.Controls.Add(this.btnGetUsage);
			this.Controls.Add(this.btnSetUsage);
			this.Controls.Add(this.btnGetLocation);
			this.Controls.Add(this.btnSetLocation);
			this.Controls.Add(this.btnGetMapStatus);
			this.Controls.Add(this.btnSetMapStatus);
			this.Controls.Add(this.btnGetState);
			this.Controls.Add(this.btnSetIdState);
			this.Controls.Add(this.btnDelIno);
			this.Controls.Add(this.btnGetInfo);
			this.Controls.Add(this.btnSetInfo);
			this.Controls.Add(this.btnAlloc);
			this.Controls.Add(this.btnGetList);
			this.Controls.Add(this.cbId);
			this.Controls.Add(this.label1);
			this.Name = "formCAR";
			this.Text = "formCAR";
			this.Load += new System.EventHandler(this.formCAR_Load);
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formCAR_FormClosing);
			this.groupBox1.ResumeLayout(false);
			this.groupBox1.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion
	}
}
