// formEC.cs
//   Eng4Class EC-class DEMO
// ----------
//
using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using System.Runtime.InteropServices;
using DshEngClass;
namespace PrinoRix
{
// ----------------------------------------------
// Main Form Class
// ----------------------------------------------
	public class formEC : System.Windows.Forms.Form
	{
		/// <summary>
		/// Lets a user inspect and change the variables a DshEC object exposes. On load it fills
		/// id_list and name_list from get_id_list and shows the names in cbId. Every button handler
		/// first calls get_id to select the chosen id in the single shared ec_class, then reads or
		/// writes one property and logs the result through the main form. int4_list, new_asize,
		/// list_vid and max_list_size hold test data shared between handlers. Closing flags any
		/// open formDgv, disposes ec_class and re-enables the owner's button, and WndProc
		/// re-enables btnShowDgv when formDgv reports that it has closed.
		/// </summary>
		const int MAX_ID = 5000;
		/// <summary>
		/// get_id returns this when ec_class rejects the id, and refresh_val checks for it; it
		/// equals UInt32.MaxValue, which get_id also passes to set_id when nothing is selected.
		/// </summary>
		public const uint UNDEFID = 0xffffffff;
		/// <summary>
		/// Length of int4_list; new_asize must not exceed it, because btnSetArrayVal copies
		/// new_asize elements from int4_list.
		/// </summary>
		const int MAX_ARRAY_SIZE = 256;
		formMain fm;
		/// <summary>
		/// Only the first id_count entries of id_list and name_list are filled at load, in the same
		/// order as the cbId items.
		/// </summary>
		int id_count;
		DshEC ec_class;
		formDgv f_dgv = null;
		/// <summary>
		/// id_list and name_list are parallel: entry i is the id and name of combo item i, and
		/// get_id indexes both with SelectedIndex.
		/// </summary>
		uint[] id_list = new uint[MAX_ID];
		string[] name_list = new string[MAX_ID];

		/// <summary>
		/// Element count used by btnSetArrayVal; it starts at 256 and btnChangeSize sets it to 100,
		/// giving a 400-byte buffer.
		/// </summary>
		int new_asize = MAX_ARRAY_SIZE;
		int[] int4_list = new int[MAX_ARRAY_SIZE];

		/// <summary>
		/// Holds the last list size from txtListSize, or 0 after btnVidListSizeZero.
		/// </summary>
		int max_list_size = 8;
		uint[] list_vid = new uint[8]; // max list_vid fix size == 8

		private System.ComponentModel.IContainer components;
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
		internal System.Windows.Forms.TextBox txtVal;
		internal System.Windows.Forms.Label label2;
		internal System.Windows.Forms.ComboBox cbId;
		internal System.Windows.Forms.Label label1;
		internal System.Windows.Forms.Button btnShowDgv;
		internal System.Windows.Forms.Button btnChangeSize;
		internal System.Windows.Forms.Button btnSetArrayVal;
		internal System.Windows.Forms.Button btnGetArrayVal;
		internal System.Windows.Forms.Button btnChangeSizeZero;
		internal System.Windows.Forms.Button btnVidListSizeZero;
		internal System.Windows.Forms.Button btnSetListOne;
		internal System.Windows.Forms.Button btnSetListAll;
		internal System.Windows.Forms.Button btnVidListSize;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.TextBox txtListSize;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.TextBox txtVidCount;
		
		
		public formEC()
		{
			InitializeComponent();
		}
		
		
		private void formEC_Load(System.Object sender, System.EventArgs e)
		{
			// The form must be shown with a formMain as Owner; a null or different owner fails
			// here or at the next line.
			fm = (formMain)(this.Owner);

			this.Top = 0;
			// Places this window at the top of the screen, directly to the right of the main form.
			this.Left = fm.Left + fm.Width;

			ec_class = new DshEC();

			// get_id_list fills both arrays, up to MAX_ID entries, and returns the count; with a
			// count of 0 the combo stays empty and SelectedIndex stays -1.
			id_count = ec_class.get_id_list(id_list,name_list,MAX_ID);
			cbId.Items.Clear();
			if(id_count >0){
			  for(int i=0; i< id_count; i++){
				cbId.Items.Add(name_list[i]);
			  }
			  // Setting the index to 0 raises SelectedIndexChanged, which already calls
			  // refresh_val, so refresh_val runs twice on load.
			  cbId.SelectedIndex = 0;
			}
			refresh_val();
		}
		void formEC_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
		{
			// formDgv is flagged before ec_class is disposed; re-enabling btnEc lets the main form
			// open a new EC window, and the FX_EC form info is reset.
			post_closing();
			ec_class.Dispose();
			fm.btnEc.Enabled =true;
			class_form_info.reset_form_info(class_form_info.FX_EC);	   
		}

// ----------------------------------------------
// Quit
// ----------------------------------------------
		void btnQuit_Click(object sender, System.EventArgs e)
		{
			this.Close();
		}

// -------------------------------------------
// output log LISTBOX
// --------------------------------------------
		void OutLog(string str)
		{
			// Logs through the static formMain.fm rather than the fm field, and appends a newline
			// to each entry.
			formMain.fm.OutLog(str + "\n");
		}

// ----------------------------------------------
// get id number
// ----------------------------------------------
		uint get_id()
		{
			// Every handler calls this first. It selects the combo box's id in ec_class; with
			// nothing selected no variable has the id. Returns UNDEFID and logs when
			// ec_class.valid is false, leaving it to callers to check valid.
			uint id =0;
			id = (cbId.SelectedIndex < 0) ? UInt32.MaxValue : id_list[cbId.SelectedIndex];
			ec_class.set_id(id);
			if(ec_class.valid == false){
				OutLog("!! ecid invalid");
				return(UNDEFID);
			}
			OutLog("** ecid = "+id.ToString()+" "+name_list[cbId.SelectedIndex]);
			return(id);
		}


// ----------------------------------------------
// get ecid list
// ----------------------------------------------
		void btnGetList_Click(object sender, System.EventArgs e)
		{
			OutLog("----- ECID List -----");
			get_id();
			// Reloads the shared arrays and logs each entry as index, id padded to 5 characters,
			// and name; the cbId items are not rebuilt.
			int cnt = ec_class.get_id_list(id_list,name_list,MAX_ID);
			for(int i=0; i<cnt; i++){
				OutLog("   "+DshLib.LeftPad(i.ToString(),3)+". = "+DshLib.LeftPad(id_list[i].ToString(),5)+" "+name_list[i]+"\n");
			}
		}

// ----------------------------------------------
// get values information
// ----------------------------------------------
		void btnGetAll_Click(object sender, System.EventArgs e)
		{
			get_id();
			// The selected ec_class is passed by ref for display; this handler does not check
			// valid first.
			disp_v_info.disp_DshEC(ref ec_class);
		}

// ----------------------------------------------
// get VName
// ----------------------------------------------
		void btnGetName_Click(object sender, System.EventArgs e)
		{
			get_id();
			if(ec_class.valid == false){
				return;
			}
			OutLog("    vname = "+ec_class.name);
		}

// ----------------------------------------------
// set Value
// ----------------------------------------------
		void btnSetVal_Click(object sender, System.EventArgs e)
		{
			IntPtr val=IntPtr.Zero;

			get_id();
			if(ec_class.valid == false){
				return;
			}
			string str = txtVal.Text;
			// StringToFormatData turns the text into unmanaged data of the variable's format; this
			// handler owns that buffer and frees it after set_value, which returns a negative
			// value on failure.
			val = DshLib.StringToFormatData(str, ec_class.format);
			if(ec_class.set_value(val) < 0){
				OutLog("  !! set error");
			}else{
				OutLog("  set OK");
			}
			Marshal.FreeCoTaskMem(val);
		}
		
// ----------------------------------------------
// get value
// ----------------------------------------------
		void btnGetVal_Click(object sender, System.EventArgs e)
		{
			get_id();
			if(ec_class.valid == false){
				return;
			}
			// value is an unmanaged pointer decoded by format; putting the text in txtVal lets the
			// user edit it and set it again.
			string str = DshLib.ptr_to_string(ec_class.value, ec_class.format);
			OutLog("    value   = "+str);
			txtVal.Text = str;
			// A positive list_vcount marks a list variable whose linked ids are shown by
			// disp_linked_var.
			if(ec_class.list_vcount > 0){
				OutLog("      - LIST items - v count = "+ec_class.list_vcount);
				disp_v_info.disp_linked_var(ec_class.list_vcount, ec_class.list_vid_list, 0);
			}
			get_value_by_format();
		}

// ----------------------------------------------
// get value  by ecd
// ----------------------------------------------
		/*
		  L A
		 I1 I2 I4 I8
          U1 U2 U4 U8  :   U4
		  F4 F8        :   F4 
		  B C BOOLEAN
		*/
		void get_value_by_format()
		{
			// Reads the value again through the typed get_value overload that matches
			// ec_class.format. A negative ret is an error and 0 means not set. A format not listed
			// leaves ret at 0, so it is logged as not set.
			//--- ALL type variable (can change input data no aline) ---
			byte   u1val = 0;
			sbyte  i1val = 0;
			ushort u2val = 0;
			short  i2val = 0;
			uint   u4val = 0;
			int    i4val = 0;
			ulong  u8val = 0;
			long   i8val = 0;
			float  f4val = 0.0f;
			double f8val = 0.0;
			bool   bval = false;
			//---
			string FormatTypeName = "";
			string ValueText = "";
			int ret = 0;

			OutLog("==== get_value() method ====");
			switch(ec_class.format){
			case(DshLib.DSJD_LONG):
				FormatTypeName = "L";
				ret = ec_class.get_value(out i4val);
				ValueText = i4val.ToString();
				break;
			case(DshLib.DSJD_STRING):
				FormatTypeName = "A";
				ret = ec_class.get_value(out ValueText);
				break;
			case(DshLib.DSJD_BYTE):
				FormatTypeName = "B";
				ret = ec_class.get_value(out u1val);
				ValueText = u1val.ToString();
				break;
			case(DshLib.DSJD_BOOLEAN):
				FormatTypeName = "BOOLEAN";
				ret = ec_class.get_value(out bval);
				ValueText = bval.ToString();
				break;
			case(DshLib.DSJD_U1):
				FormatTypeName = "U1";
				ret = ec_class.get_value(out u1val);
				ValueText = u1val.ToString();
				break;
			case(DshLib.DSJD_I1):
				FormatTypeName = "I1";
				ret = ec_class.get_value(out i1val);
				ValueText = i1val.ToString();
				break;
			case(DshLib.DSJD_U2):
				FormatTypeName = "U2";
				ret = ec_class.get_value(out u2val);
				ValueText = u2val.ToString();
				break;
			case(DshLib.DSJD_I2):
				FormatTypeName = "I2";
				ret = ec_class.get_value(out i2val);
				ValueText = i2val.ToString();
				break;
			case(DshLib.DSJD_U4):
				FormatTypeName = "U4";
				ret = ec_class.get_value(out u4val);
				ValueText = u4val.ToString();
				break;
			case(DshLib.DSJD_I4):
				FormatTypeName = "I4";
				ret = ec_class.get_value(out i4val);
				ValueText = i4val.ToString();
				break;
			case(DshLib.DSJD_U8):
				FormatTypeName = "U8";
				ret = ec_class.get_value(out u8val);
				ValueText = u8val.ToString();
				break;
			case(DshLib.DSJD_I8):
				FormatTypeName = "I8";
				ret = ec_class.get_value(out i8val);
				ValueText = i8val.ToString();
				break;
			case(DshLib.DSJD_F4):
				FormatTypeName = "F4";
				ret = ec_class.get_value(out f4val);
				ValueText = f4val.ToString();
				break;
			case(DshLib.DSJD_F8):
				FormatTypeName = "F8";
				ret = ec_class.get_value(out f8val);
				ValueText = f8val.ToString();
				break;
			default:
				break;
			}
			if(ret < 0){
				OutLog(" !! ID or format error ");
				return;
			}

			if(ret == 0){
				OutLog(" >> value not set");
				return;
			}

			OutLog("    "+FormatTypeName.PadRight(10)+"value = "+ValueText);

		}

// ----------------------------------------------
// get nominal
// ----------------------------------------------
		void btnGetNominal_Click(object sender, System.EventArgs e)
		{
			uint id = get_id();
			ec_class.set_id(id);
			if(ec_class.valid == false){
				return;
			}
			// nominal is decoded from a pointer by format, in the same way as value, min_value and
			// max_value.
			string str = DshLib.ptr_to_string(ec_class.nominal, ec_class.format);
			OutLog("    nominal = "+str);
		}

// ----------------------------------------------
// get min
// ----------------------------------------------
		void btnGetMin_Click(object sender, System.EventArgs e)
		{
			get_id();
			if(ec_class.valid == false){
				return;
			}
			string str = DshLib.ptr_to_string(ec_class.min_value, ec_class.format);
			OutLog("    min     = "+str);
		}
		
// ----------------------------------------------
// get max
// ----------------------------------------------
		void btnGetMax_Click(object sender, System.EventArgs e)
		{
			get_id();
			if(ec_class.valid == false){
				return;
			}
			string str = DshLib.ptr_to_string(ec_class.max_value, ec_class.format);
			OutLog("    max     = "+str);
		}

// ----------------------------------------------
// get data format
// ----------------------------------------------
		void btnGetFormat_Click(object sender, System.EventArgs e)
		{
			uint id = get_id();
			ec_class.set_id(id);
			if(ec_class.valid == false){
				return;
			}
			OutLog("    vname = "+ec_class.name);
			// get_ic_name turns the numeric format code into its display name.
			OutLog("    fmt   = "+HSMS.get_ic_name(ec_class.format));
		}


// ----------------------------------------------
// get array size
// ----------------------------------------------
		void btnGetArraySize_Click(object sender, System.EventArgs e)
		{
			get_id();
			if(ec_class.valid == false){
				return;
			}
			OutLog("    size    = "+ec_class.size);
		}

// ----------------------------------------------
// check Value
// ----------------------------------------------
		void btnCheckVal_Click(object sender, System.EventArgs e)
		{
			IntPtr val=IntPtr.Zero;
			int ret;

			get_id();
			if(ec_class.valid == false){
				return;
			}
			string str = txtVal.Text;
			val = DshLib.StringToFormatData(str, ec_class.format);
			// check_value returns 0 when the value is in range, -2 when it is below min and -3
			// when it is above max; any other result is logged as an id error, and the buffer is
			// freed on every path.
			ret = ec_class.check_value(val);
			if(ret == 0){
				OutLog("        min >= val <= max");
			}else if(ret == -2){
				OutLog("        min < val");
			}else if(ret == -3){
				OutLog("        val > max");
			}else{
				OutLog("  !! id error");
			}
			Marshal.FreeCoTaskMem(val);
		}


// ----------------------------------------------
// get unit
// ----------------------------------------------
		void btnGetUnits_Click(object sender, System.EventArgs e)
		{
			get_id();
			if(ec_class.valid == false){
				return;
			}
			OutLog("    units = "+ec_class.units);
		}

		private void cbId_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			this.refresh_val();
		}

		private void refresh_val()
		{
			// When the id is rejected, txtVal keeps its previous text.
			uint id=get_id();
			if(id==UNDEFID){
				return;
			}
			txtVal.Text = DshLib.ptr_to_string(ec_class.value, ec_class.format);
		}

		void btnShowDgv_Click(System.Object sender, System.EventArgs e)
		{
			// A new formDgv is created on each click; disabling the button until WM_DGV_CLOSED
			// arrives keeps it to one at a time, and f_caller lets formDgv post back to this
			// window.
			f_dgv = new formDgv();
			f_dgv.f_caller = this;
			f_dgv.set_XDGV(formDgv.XDGV_EC);
			this.btnShowDgv.Enabled = false;
			f_dgv.Show();
		}
// --- post message to window on closing ---
		void post_closing()
		{
			if(f_dgv != null){
				// Only sets a flag on formDgv; f_dgv is cleared when WM_DGV_CLOSED arrives, not
				// here.
				f_dgv.close_flag = 1;
			}
		}
// ---- form_Ecの WndProc() ------------
		[System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name="FullTrust")]
		protected override void WndProc(ref Message m)
		{
			switch (m.Msg){
			// Re-enables the button and drops the reference so a new formDgv can be opened;
			// base.WndProc still handles every message.
			case formDgv.WM_DGV_CLOSED :	// dgv purge button pushed
				btnShowDgv.Enabled = true;
				f_dgv=null; 
				break;
			}
			base.WndProc (ref m);
		}

// ============ test methods ======================
// ----------------------------------------------
// get array value
// ----------------------------------------------
		void btnGetArrayVal_Click(System.Object sender, System.EventArgs e)
		{
			get_id();
			if(ec_class.valid == false){
				return;
			}
			get_array_value_by_format();
		}

		private void setup_int4_list()
		{
			for(int i=0; i<MAX_ARRAY_SIZE; i++){
				// Each element is its index plus 5: int4_list[0]=5, [99]=104, [255]=260.
				int4_list[i] = i+5;				
			}
		}
		
// ----------------------------------------------
// set array value
// ----------------------------------------------
		void btnSetArrayVal_Click(System.Object sender, System.EventArgs e)
		{
			IntPtr val=IntPtr.Zero;

			setup_int4_list();
			get_id();
			if(ec_class.valid == false){
				return;
			}
			// Each int takes 4 bytes: 256 elements need 1024 bytes, or 400 after btnChangeSize;
			// the buffer is hex-dumped before set_value and freed afterwards.
			val = Marshal.AllocCoTaskMem(new_asize*4); // int =4byte * new_asize
			Marshal.Copy(int4_list,0,val,new_asize);
			DshEngClass.eng_lib.hex_dump("*Eng4Class* -- EC btnSetArrayVal()", val, new_asize*4);
			if(ec_class.set_value(val) < 0){
				OutLog("  !! set error");
			}else{
				OutLog("  set OK");
			}
			Marshal.FreeCoTaskMem(val);
		}
		
// ----------------------------------------------
// get value  by ecd
// ----------------------------------------------
		void get_array_value_by_format()
		{
			int put_size=0;

			// String and list variables are not read as arrays.
			if(ec_class.format == DshLib.DSJD_STRING || ec_class.format == DshLib.DSJD_LONG){
				OutLog("!! this variable : L or A , no operation");
				return;
			}
			// Fixed 32768-byte buffer; get_value returns a negative value on error, disp_item_data
			// reads ec_class.size elements by format, and the buffer is freed on both paths.
			IntPtr val= System.Runtime.InteropServices.Marshal.AllocCoTaskMem(32768);
			put_size = ec_class.get_value(val);
			if(put_size < 0){
				OutLog("!! ec_class.get_value() error");
				Marshal.FreeCoTaskMem(val);
				return;
			}
			disp_data_item.disp_item_data(val, ec_class.format, ec_class.size);
			Marshal.FreeCoTaskMem(val);

			return;
		}

// ----------------------------------------------
// resize array
// ----------------------------------------------
		private void btnChangeSize_Click(object sender, System.EventArgs e)
		{
			int ret;
			new_asize = 100;  //must be <= MAX_ARRAY_SIZE
			get_id();
			// Resizes whichever id get_id selected, without checking valid; the 100 stored in
			// new_asize also sets how many elements the next btnSetArrayVal writes.
			ret=ec_class.resize_array(new_asize);
			if(ret < 0){
				OutLog("!! ec_class.resize_array() error");
			}
		}

		private void btnChangeSizeZero_Click(object sender, System.EventArgs e)
		{
			int ret;
			get_id();
			// Same as btnChangeSize but with size 0; new_asize is left unchanged.
			ret=ec_class.resize_array(0);
			if(ret < 0){
				OutLog("!! ec_class.resize_array_ZERO() error");
			}
		}


// --------------------------------------------
// VID LIST 
// --------------------------------------------
// set linked vid

		void setup_vid_list()
		{
			uint id_base;

			/* test data for ECID 1601-1608 */
			id_base = 1601;
			// Stores the ids in descending order, so index 0 holds 1608 and index 7 holds 1601.
			list_vid[0] = 1608;
			list_vid[1] = 1607;
			list_vid[2] = 1606;
			list_vid[3] = 1605;
			list_vid[4] = 1604;
			list_vid[5] = 1603;
			list_vid[6] = 1602;
			list_vid[7] = 1601;

			// A separate DshEC instance writes the linked ids' values, so the id selected in
			// ec_class is not changed; each set_id is followed by a uint set_value, and the
			// results are not checked.
			DshEngClass.DshEC DshEC_V = new DshEngClass.DshEC();
			DshEC_V.set_id(id_base);
			DshEC_V.set_value((uint)(201));

			DshEC_V.set_id(id_base+1);
			DshEC_V.set_value((uint)(200));

			DshEC_V.set_id(id_base+2);
			DshEC_V.set_value((uint)(3111));

			DshEC_V.set_id(id_base+3);
			DshEC_V.set_value((uint)(15829));

			DshEC_V.set_id(id_base+4);
			DshEC_V.set_value((uint)(15859));

			DshEC_V.set_id(id_base+5);
			DshEC_V.set_value((uint)(15812));

			DshEC_V.set_id(id_base+6);
			DshEC_V.set_value((uint)(15826));

			DshEC_V.set_id(id_base+7);
			DshEC_V.set_value((uint)(15808));
		}


		private void btnVidListSize_Click(object sender, System.EventArgs e)
		{
			int ret;
			// Int32.Parse throws if the text is not a whole number.
			max_list_size = Int32.Parse(txtListSize.Text.Trim());
			setup_vid_list();
			get_id();
			// setup_vid_list runs first so the linked ids hold values before the list is resized.
			ret = ec_class.resize_L_VidList(max_list_size);
			if(ret < 0){
				OutLog("resize_L_VidList() error");
				return;
			}
			OutLog("resize_L_VidList() OK");
		}

		private void btnSetListAll_Click(object sender, System.EventArgs e)
		{
			int ret;
			int VidCount=Int32.Parse(txtVidCount.Text.Trim());
			setup_vid_list();
			get_id();
			// Passes the whole 8-entry array with the count from txtVidCount in one call.
			ret = ec_class.set_L_VidList(list_vid, VidCount);
			if(ret < 0){
				OutLog("set_L_VidList() error");
				return;
			}
			OutLog("set_L_VidList() OK");
		}

		private void btnSetListOne_Click(object sender, System.EventArgs e)
		{
			int i;
			int ret=1;
			setup_vid_list();
			get_id();
			int VidCount=Int32.Parse(txtVidCount.Text.Trim());
			// Sets one entry per index, e.g. i=0 gets 1608 and i=1 gets 1607; ret starts at 1, so
			// a count of 0 logs nothing, and OK is logged only when the last call returned 0.
			for(i=0; i<VidCount; i++){
				// list_vid has 8 entries, so a larger count stops with an error at i=8.
				ret = (i < list_vid.Length) ? ec_class.set_L_VidList(list_vid[i],i) : -1;
				if(ret < 0){
					OutLog("set_L_VidList() error  i="+i);
					break;
				}
			}
			if(ret == 0){
				OutLog("set_L_VidList() OK");
			}
		}

		private void btnVidListSizeZero_Click(object sender, System.EventArgs e)
		{
			int ret;
			// Resets the stored size to 0 as well as resizing the selected list to 0.
			max_list_size = 0;
			get_id();
			ret = ec_class.resize_L_VidList(max_list_size);
			if(ret < 0){
				OutLog("resize_L_VidListZero() error");
				return;
			}
			OutLog("resize_L_VidListero() OK");
		}




// ============ ここまで ================


		protected override void Dispose( bool disposing )
		{
			// components is disposed only when disposing is true and it has been set.
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}



#region  InitializeComponent 
		/// <summary>
		/// Creates and places all controls, wires every Click handler plus cbId's
		/// SelectedIndexChanged and the form's Load and FormClosing, with layout suspended until
		/// the end.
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
			this.btnQuit.Location = new System.Drawing.Point(186,443);
			this.btnQuit.Name = "btnQuit";
			this.btnQuit.Size = new System.Drawing.Size(47, 23);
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
			this.label1.Text = "ECID選択";
			// 
			// btnShowDgv
			// 
			this.btnShowDgv.BackColor = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(192)))), ((System.Int32)(((System.Byte)(255)))), ((System.Int32)(((System.Byte)(192)))));
			this.btnShowDgv.Location = new System.Drawing.Point(9, 443);
			this.btnShowDgv.Name = "btnShowDgv";
			this.btnShowDgv.Size = new System.Drawing.Size(104, 23);
			this.btnShowDgv.TabIndex = 68;
			this.btnShowDgv.Text = "情報一覧表";
			this.btnShowDgv.UseVisualStyleBackColor = false;
			this.btnShowDgv.Click += new System.EventHandler(this.btnShowDgv_Click);
			// 
			// btnChangeSize
			// 
			this.btnChangeSize.Location = new System.Drawing.Point(9, 306);
			this.btnChangeSize.Name = "btnChangeSize";
			this.btnChangeSize.Size = new System.Drawing.Size(104, 23);
			this.btnChangeSize.TabIndex = 75;
			this.btnChangeSize.Text = "配列ｻｲｽﾞ変更";
			this.btnChangeSize.Click += new System.EventHandler(this.btnChangeSize_Click);
			// 
			// btnSetArrayVal
			// 
			this.btnSetArrayVal.Location = new System.Drawing.Point(129, 277);
			this.btnSetArrayVal.Name = "btnSetArrayVal";
			this.btnSetArrayVal.Size = new System.Drawing.Size(104, 23);
			this.btnSetArrayVal.TabIndex = 74;
			this.btnSetArrayVal.Text = "配列ﾃﾞｰﾀ設定";
			this.btnSetArrayVal.Click += new System.EventHandler(this.btnSetArrayVal_Click);
			// 
			// btnGetArrayVal
			// 
			this.btnGetArrayVal.Location = new System.Drawing.Point(9, 277);
			this.btnGetArrayVal.Name = "btnGetArrayVal";
			this.btnGetArrayVal.Size = new System.Drawing.Size(104, 23);
			this.btnGetArrayVal.TabIndex = 73;
			this.btnGetArrayVal.Text = "配列ﾃﾞｰﾀ取得";
			this.btnGetArrayVal.Click += new System.EventHandler(this.btnGetArrayVal_Click);
			// 
			// btnChangeSizeZero
			// 
			this.btnChangeSizeZero.Location = new System.Drawing.Point(126, 306);
			this.btnChangeSizeZero.Name = "btnChangeSizeZero";
			this.btnChangeSizeZero.Size = new System.Drawing.Size(104, 23);
			this.btnChangeSizeZero.TabIndex = 76;
			this.btnChangeSizeZero.Text = "配列ｻｲｽﾞ=0";
			this.btnChangeSizeZero.Click += new System.EventHandler(this.btnChangeSizeZero_Click);
			// 
			// btnVidListSizeZero
			// 
			this.btnVidListSizeZero.Location = new System.Drawing.Point(129, 381);
			this.btnVidListSizeZero.Name = "btnVidListSizeZero";
			this.btnVidListSizeZero.Size = new System.Drawing.Size(104, 23);
			this.btnVidListSizeZero.TabIndex = 83;
			this.btnVidListSizeZero.Text = "Listｻｲｽﾞ 0";
			this.btnVidListSizeZero.Click += new System.EventHandler(this.btnVidListSizeZero_Click);
			// 
			// btnSetListOne
			// 
			this.btnSetListOne.Location = new System.Drawing.Point(9, 410);
			this.btnSetListOne.Name = "btnSetListOne";
			this.btnSetListOne.Size = new System.Drawing.Size(104, 23);
			this.btnSetListOne.TabIndex = 82;
			this.btnSetListOne.Text = "List vid1個設定";
			this.btnSetListOne.Click += new System.EventHandler(this.btnSetListOne_Click);
			// 
			// btnSetListAll
			// 
			this.btnSetListAll.Location = new System.Drawing.Point(129, 410);
			this.btnSetListAll.Name = "btnSetListAll";
			this.btnSetListAll.Size = new System.Drawing.Size(104, 23);
			this.btnSetListAll.TabIndex = 81;
			this.btnSetListAll.Text = "List 全vid設定";
			this.btnSetListAll.Click += new System.EventHandler(this.btnSetListAll_Click);
			// 
			// btnVidListSize
			// 
			this.btnVidListSize.Location = new System.Drawing.Point(9, 381);
			this.btnVidListSize.Name = "btnVidListSize";
			this.btnVidListSize.Size = new System.Drawing.Size(104, 23);
			this.btnVidListSize.TabIndex = 80;
			this.btnVidListSize.Text = "Listｻｲｽﾞ変更";
			this.btnVidListSize.Click += new System.EventHandler(this.btnVidListSize_Click);
			// 
			// label4
			// 
			this.label4.AutoSize = true;
			this.label4.Font = new System.Drawing.Font("MS UI Gothic", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(128)));
			this.label4.Location = new System.Drawing.Point(75, 342);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(46, 11);
			this.label4.TabIndex = 91;
			this.label4.Text = "ﾘｽﾄｻｲｽﾞ";
			// 
			// txtListSize
			// 
			this.txtListSize.Location = new System.Drawing.Point(78, 356);
			this.txtListSize.Name = "txtListSize";
			this.txtListSize.Size = new System.Drawing.Size(28, 19);
			this.txtListSize.TabIndex = 90;
			this.txtListSize.Text = "8";
			this.txtListSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			// 
			// label3
			// 
			this.label3.AutoSize = true;
			this.label3.Font = new System.Drawing.Font("MS UI Gothic", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(128)));
			this.label3.Location = new System.Drawing.Point(134, 342);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(33, 11);
			this.label3.TabIndex = 89;
			this.label3.Text = "VID数";
			// 
			// txtVidCount
			// 
			this.txtVidCount.Location = new System.Drawing.Point(137, 356);
			this.txtVidCount.Name = "txtVidCount";
			this.txtVidCount.Size = new System.Drawing.Size(28, 19);
			this.txtVidCount.TabIndex = 88;
			this.txtVidCount.Text = "8";
			this.txtVidCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			// 
			// formEC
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
			this.Name = "formEC";
			this.Text = "formEC";
			this.Load += new System.EventHandler(this.formEC_Load);
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formEC_FormClosing);
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion

	} // end of formEC class
} // end of namespace PrinoRix
