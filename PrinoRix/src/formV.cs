/*
 * A Windows Forms test window for a DshV variable object. On load it fills a combo box with the
 * variable ids and names from the dll. Each button first calls get_id, which binds the shared
 * v_class to the selected id. The handler then reads or writes one aspect of that variable (value,
 * nominal, min/max, format, units, array data or linked vid list) and logs the result through the
 * main form. The form opens at most one formDgv child at a time, learns of its closing through
 * WndProc, and on its own closing flags the child, disposes v_class and re-enables the main form's
 * button.
 */
using System;
using System.Runtime.InteropServices;

using System.Windows.Forms;
using System.Drawing;

using DshEngClass;		// dll 用



namespace PrinoRix
{
	public class formV : System.Windows.Forms.Form
	{
		/// <summary>
		/// Capacity of id_list and name_list; it is also passed to get_id_list as the maximum
		/// number of entries to return.
		/// </summary>
		private const int MAX_ID = 10000;	// ID MAX

		/// <summary>
		/// Returned by get_id when the selected variable is not valid; refresh_val tests for it. It
		/// equals UInt32.MaxValue, the id get_id uses when nothing is selected.
		/// </summary>
		public const uint UNDEFID = 0xffffffff;
		
		/// <summary>
		/// Parallel arrays: entry i of id_list and name_list describe the same variable, and combo
		/// box index i was added from them in the same order.
		/// </summary>
		private uint[] id_list = new uint[MAX_ID];			// ID取得用
		private string[] name_list = new string[MAX_ID];	// ID取得用

		private const int MAX_ARRAY_SIZE = 5000;
		/// <summary>
		/// Element count used by btnSetArrayVal for both the buffer size and the number of ints
		/// copied from int4_list, so it must not exceed that array's length. It starts at 5000;
		/// btnChangeSize sets it to 100.
		/// </summary>
		private int new_asize = MAX_ARRAY_SIZE;

		// ----------------
		private formMain	fm;
		private int			id_count;
		/// <summary>
		/// Shared by every handler. Each set_id call changes which variable all later property
		/// reads and writes refer to, so its state is whatever id was set last.
		/// </summary>
		private DshV		v_class;

		/// <summary>
		/// Null while no grid window is open; set in btnShowDgv_Click and cleared in WndProc when
		/// the child reports closing.
		/// </summary>
		private                   formDgv f_dgv;

		/// <summary>
		/// Starting values for btnVset. They persist across clicks, so each click continues from
		/// where the previous one stopped.
		/// </summary>
		private int				t1 = 1000;
		private int				t2 = 2000;
		private int				t3 = 30000;
		private int				t4 = 40000;

		/// <summary>
		/// Assigned fixed ids only inside btnVset_Click.
		/// </summary>
		private uint			id1;
		private uint			id2;
		private uint			id3;
		private uint			id4;

		private System.ComponentModel.IContainer components = null;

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
		private System.Windows.Forms.Button btnVset;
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

		/// <summary>
		/// Source data for btnSetArrayVal; setup_int4_list fills it with 5, 6, 7 … 5004.
		/// </summary>
		private int[] int4_list = new int[MAX_ARRAY_SIZE];	// Int4

		/// <summary>
		/// List size passed to resize_L_VidList, taken from txtListSize or set to 0.
		/// </summary>
		private int max_list_size = 8;	// max vlist size is 8
		/// <summary>
		/// Eight vids filled by setup_vid_list and sent by the list-setting handlers.
		/// </summary>
		private uint[] list_vid = new uint[8];

		// --------------------------

		public formV()
		{
			//
			// Windows フォーム デザイナ サポートに必要です。
			//
			InitializeComponent();
		}

		// ------------------------------------
		private void formV_Load(object sender, System.EventArgs e)
		{
			// Main窓のインスタンスを得る
			fm = (formMain)this.Owner;	

			// Places this window at the top of the screen, directly to the right of the main
			// window. The cast above requires the owner to be a formMain.
			this.Top  = 0;
			this.Left = fm.Left + fm.Width;

			// Created here and disposed in formV_FormClosing, so it is usable for the form's whole
			// lifetime.
			v_class = new DshV();		// in C# implemented for this class

			// Fills both parallel arrays and returns how many entries are valid.
			id_count = v_class.get_id_list( id_list, name_list, MAX_ID );

			// コンボボックスに変数名を登録

			cbId.Items.Clear();

			// With a count of zero or less the combo stays empty, and get_id later sees
			// SelectedIndex −1.
			if( id_count > 0 ) {

				for( int i=0; i<id_count; i++ ) {
					cbId.Items.Add( name_list[i] );
				}

				// Changing the index from −1 raises SelectedIndexChanged, which already calls
				// refresh_val once before the explicit call below.
				cbId.SelectedIndex = 0;
			}

			refresh_val();
		}
		// ------------------------
		private void formV_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
		{
			// Sets the close flag on an open grid window.
			post_closing();			// 枝窓に親窓が閉じることを伝える

			// After this v_class must not be used.
			v_class.Dispose();

			// Lets the main window's button for this form be clicked again.
			fm.btnV.Enabled = true;

			class_form_info.reset_form_info( class_form_info.FX_V );
		}

		// -------------------------
		private void btnQuit_Click(object sender, System.EventArgs e)
		{
			this.Close();
		}

		// -----------
		private void OutLog( string str )
		{
			// Adds the newline that every log line needs.
			formMain.fm.OutLog( str + "\n" );
		}

		// ---------
		// 選択した変数IDを得てクラスに渡す

		private uint get_id()
		{
			uint id;

			// Combo items were added in id_list order, so the selected index maps directly to an
			// id. With nothing selected no variable has the id, so v_class is invalid.
			id = ( cbId.SelectedIndex < 0 ) ? UInt32.MaxValue : id_list[ cbId.SelectedIndex ];

			// set_id must come before any v_class property access; valid then reflects the id just
			// set.
			v_class.set_id( id );

			// On failure v_class keeps the invalid id, so callers test either the return value or
			// v_class.valid.
			if( !v_class.valid ) {
				OutLog( "!! vid invalid" );
				return( UNDEFID );
			}
			else {
				OutLog( "** vid = " + id.ToString() + 
					" " + name_list[cbId.SelectedIndex] );

				return( id );
			}
		}

		// --------------
		private void btnGetList_Click(object sender, System.EventArgs e)
		{

			OutLog( "----- VID List -----" );
			
			get_id();		//  一度ＩＤ読込みして for Batch-mode API 

			int rcount;
			// Rereads the list into the same arrays without rebuilding the combo box. Each printed
			// line ends with its own "\n" in addition to the one OutLog adds.
			rcount = v_class.get_id_list( id_list, name_list, MAX_ID );

			for( int i=0; i<rcount; i++ ) {
				// LeftPad widths 3 and 5 align the index and id columns.
				OutLog( "   " + DshLib.LeftPad(i.ToString(),3) + ". = " +
					DshLib.LeftPad( id_list[i].ToString(),5) + " " +
					name_list[i] + "\n" );
			}
		}

		// --------------
		private void btnGetAll_Click(object sender, System.EventArgs e)
		{
			get_id();		//  一度ＩＤ読込みして for Batch-mode API		

			disp_v_info.disp_DshV( ref v_class );
		}


		// --------------
		private void btnGetName_Click(object sender, System.EventArgs e)
		{
			get_id();		//  一度ＩＤ読込みして for Batch-mode API

			// As in the other getters, the guard reads v_class.valid instead of get_id's return
			// value.
			if( v_class.valid == false ) {
				return;
			}

			OutLog( "    vname = " + v_class.name );

		}
		// --------------
		private void btnSetVal_Click(object sender, System.EventArgs e)
		{
			get_id();		//  一度ＩＤ読込みして for Batch-mode API
			if( v_class.valid == false ) {
				return;
			}
			else {
				string val_str = txtVal.Text;

				// Converts the text into a native buffer laid out for the variable's format. The
				// buffer is released with FreeCoTaskMem below whether the set succeeds or fails.
				IntPtr ptr_to_data = DshLib.StringToFormatData( val_str, v_class.format );

				// A negative return means the write failed.
				if( v_class.set_value( ptr_to_data ) < 0 ) {
					OutLog( "  !! set error" );
				}
				else {
					OutLog( "  set OK" );
				}

				Marshal.FreeCoTaskMem( ptr_to_data );
			}
		}

		// --------------
		private void btnGetVal_Click(object sender, System.EventArgs e)
		{
			get_id();		//  一度ＩＤ読込みして for Batch-mode API
			if( v_class.valid == false ) {
				return;
			}
			else {
				// ptr_to_string renders the raw value pointer according to the format code.
				string s = DshLib.ptr_to_string( v_class.value, v_class.format );
				OutLog( "    value   = " + s );
			}
			// ----------------------
			if( v_class.list_vcount > 0 ) {
				OutLog( "      - LIST items - v count = " + 
							v_class.list_vcount.ToString() );
				disp_v_info.disp_linked_var( v_class.list_vcount, 
									       v_class.list_vid_list, 0 );
			}
			// ----------------------
			get_value_by_format();
		}
		// ds ---
		private void get_value_by_format()
		{

			// One local for each typed out overload, so each case can pass a variable of the
			// matching type.
			byte   byte_val  = 0;
			sbyte  sbyte_val = 0;
			ushort wu2_val   = 0;
			short  wi2_val   = 0;
			uint   long_u    = 0;
			int    long_i    = 0;
			ulong  wu8_val   = 0;
			long   wi8_val   = 0;
			float  flot_val  = 0;
			double dbl_val   = 0;
			bool   bool_val  = false;

			string s_type = "";
			string s_val  = "";
			int ires      = 0;

			OutLog( "==== get_value() method ====" );

			// The format code selects the overload. For example, DSJD_U2 reads into a ushort and
			// logs under the label "U2".
			int format_type = v_class.format;

			switch( format_type ) 
			{
				// DSJD_LONG and DSJD_I4 both read into the same int.
				case DshLib.DSJD_LONG:
					s_type = "L";
					ires = v_class.get_value( out long_i );
					s_val = long_i.ToString();
					break;
				case DshLib.DSJD_BYTE:
					s_type = "B";
					ires = v_class.get_value( out byte_val );
					s_val = byte_val.ToString();
					break;
				// The string overload writes straight into s_val, so no ToString is needed.
				case DshLib.DSJD_STRING:
					s_type = "A";
					ires = v_class.get_value( out s_val );
					break;
				case DshLib.DSJD_U1:
					s_type = "U1";
					ires = v_class.get_value( out byte_val );
					s_val = byte_val.ToString();
					break;
				case DshLib.DSJD_I1:
					s_type = "I1";
					ires = v_class.get_value( out sbyte_val );
					s_val = sbyte_val.ToString();
					break;
				case DshLib.DSJD_U2:
					s_type = "U2";
					ires = v_class.get_value( out wu2_val );
					s_val = wu2_val.ToString();
					break;
				case DshLib.DSJD_I2:
					s_type = "I2";
					ires = v_class.get_value( out wi2_val );
					s_val = wi2_val.ToString();
					break;
				case DshLib.DSJD_U4:
					s_type = "U4";
					ires = v_class.get_value( out long_u );
					s_val = long_u.ToString();
					break;
				case DshLib.DSJD_I4:
					s_type = "I4";
					ires = v_class.get_value( out long_i );
					s_val = long_i.ToString();
					break;
				case DshLib.DSJD_U8:
					s_type = "U8";
					ires = v_class.get_value( out wu8_val );
					s_val = wu8_val.ToString();
					break;
				case DshLib.DSJD_I8:
					s_type = "I8";
					ires = v_class.get_value( out wi8_val );
					s_val = wi8_val.ToString();
					break;
				case DshLib.DSJD_F4:
					s_type = "F4";
					ires = v_class.get_value( out flot_val );
					s_val = flot_val.ToString();
					break;
				case DshLib.DSJD_F8:
					s_type = "F8";
					ires = v_class.get_value( out dbl_val );
					s_val = dbl_val.ToString();
					break;
				case DshLib.DSJD_BOOLEAN:
					s_type = "BOOLEAN";
					ires = v_class.get_value( out bool_val );
					s_val = bool_val.ToString();
					break;

				// An unlisted format leaves ires at 0, so the result is logged as "value not set".
				default:
					break;
            }

			// The three outcomes: negative is an error, 0 means no value is set, and positive
			// means a value was read.
			if( ires < 0 ) {
				OutLog( " !! ID or format error "  );
			}
			else if( ires == 0 ) {
				OutLog( " >> value not set" );
            }
			else {
				OutLog( "    " + s_type.PadRight(10) + "value = " + s_val );
			}
		}

		// -----------------
		private void btnGetNominal_Click(object sender, System.EventArgs e)
		{
			uint id;

			id = get_id();

			// Repeats set_id with get_id's result; when get_id returned UNDEFID, this passes that
			// value.
			v_class.set_id( id );

			if( v_class.valid == false ) {
				return;
			}
			else {
				string s = DshLib.ptr_to_string( v_class.nominal, v_class.format );
				OutLog( "    nominal = " + s );
			}

		}

		// --------------
		private void btnGetMin_Click(object sender, System.EventArgs e)
		{
			get_id();		//  一度ＩＤ読込みして for Batch-mode API
			if( v_class.valid == false ) {
				return;
			}
			else {
				string s = DshLib.ptr_to_string( v_class.min_value, v_class.format );
				OutLog( "    min     = " + s );
			}
		}

		// --------------
		private void btnGetMax_Click(object sender, System.EventArgs e)
		{
			get_id();		//  一度ＩＤ読込みして for Batch-mode API
			if( v_class.valid == false ) {
				return;
			}
			else {
				string s = DshLib.ptr_to_string( v_class.max_value, v_class.format );
				OutLog( "    max     = " + s );
			}
		}

		// --------------
		private void btnGetFormat_Click(object sender, System.EventArgs e)
		{
			uint id = get_id();

			v_class.set_id( id );

			if( v_class.valid == false ) {
				return;
			}
			else {
				OutLog( "    vname = " + v_class.name );
				// get_ic_name turns the numeric format code into a display name.
				OutLog( "    fmt   = " + HSMS.get_ic_name( v_class.format ) );
			}

		}
		// --------------
		private void btnGetArraySize_Click(object sender, System.EventArgs e)
		{
			get_id();		//  一度ＩＤ読込みして for Batch-mode API
			if( v_class.valid == false ) {
				return;
			}
			else {
				OutLog( "    size    = " + v_class.size.ToString() );
			}
		}

		// --------------
		private void btnCheckVal_Click(object sender, System.EventArgs e)
		{
			get_id();		//  一度ＩＤ読込みして for Batch-mode API
			if( v_class.valid == false ) {
				return;
			}
			else {
				string val_str = txtVal.Text;

				// fm=1,2ユニットで変数の正当性のチェックの為文字列を該当のデータ
				// に変換する必要がある

				IntPtr ptr_to_data = DshLib.StringToFormatData( val_str, v_class.format );

				int check_result;
				// Result codes: 0 is inside the range, −2 is below min, −3 is above max, and
				// anything else is logged as an id error.
				check_result = v_class.check_value( ptr_to_data );
				if( check_result == 0 ) {
					OutLog( "        min >= val <= max" );
				}
				else if( check_result == -2 ) {
					OutLog( "        min < val" );
				}
				else if( check_result == -3 ) {
					OutLog( "        val > max" );
				}
				else {
					OutLog( "  !! id error" );
				}

				Marshal.FreeCoTaskMem( ptr_to_data );
			}
		}

		// --------------
		private void btnGetUnits_Click(object sender, System.EventArgs e)
		{
			get_id();		//  一度ＩＤ読込みして for Batch-mode API
			if( v_class.valid == false ) {
				return;
			}
			else {
				OutLog( "    units = " + v_class.units );
			}
		}

		// -----------------
		private void cbId_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// Each new selection copies that variable's current value into txtVal.
			refresh_val();
		}

		private void refresh_val()
		{
			uint id = get_id();		//  一度ＩＤ読込みして for Batch-mode API
			if( id == UNDEFID ) {
				return;
			}

			// Showing the current value lets btnSetVal write back an edited version of it.
			txtVal.Text = DshLib.ptr_to_string( v_class.value, v_class.format );

		}

		// ----------------------
		private void  btnShowDgv_Click(object sender, System.EventArgs e)
		{
			// Creates a new grid window on each click. Disabling the button below keeps it to one
			// until WM_DGV_CLOSED re-enables it.
			f_dgv = new formDgv();		// 最初で最後のインスタンス生成
			// Gives the child a reference back to this form.
			f_dgv.f_caller = this;		// 邪魔ｳｨﾝﾄﾞｳ processから参照可能

			f_dgv.set_XDGV( formDgv.XDGV_V );	// X 

			btnShowDgv.Enabled = false;	// 2重生成防止
			f_dgv.Show();
		}

		// ---
		private void post_closing()
		{
			// f_dgv is null when no grid is open or after it reported closing.
			if( f_dgv != null ) {
				f_dgv.close_flag = 1;	// 親窓から閉じることを通知
			}
		}

		[System.Security.Permissions.PermissionSet(
			 System.Security.Permissions.SecurityAction.Demand, 
			 Name="FullTrust")] 
		protected override void WndProc(ref Message m)
		{
			// On WM_DGV_CLOSED the button is re-enabled and the reference dropped; every message,
			// this one included, still reaches base.WndProc.
			switch( m.Msg ) {

				case formDgv.WM_DGV_CLOSED:	// 邪魔ｳｨﾝﾄﾞｳ終了通知
				{
					btnShowDgv.Enabled = true;	// 親窓再活性化
					f_dgv = null;					// 参照を切る
					break;
				}
				default:
					break;
			}

			base.WndProc (ref m);
		}


		private void btnVset_Click(object sender, System.EventArgs e)
		{
			string val_str;

			// Fixed ids, independent of the combo selection.
			id1 = 1;
			id2 = 2;
			id3 = 8207;
			id4 = 8300;

			// Writes string values through set_value. Iteration 0 writes 1000, 2000, 30000 and
			// 40000; iteration 99 writes 10900, 21800, 59700 and 89500. The next click starts from
			// 11000, 22000, 60000 and 90000.
			for( int i=0; i<100; i++ ) {

				val_str = t1.ToString();
				v_class.set_id( id1 );
				v_class.set_value( val_str );

				val_str = t2.ToString();
				v_class.set_id( id2 );
				v_class.set_value( val_str );

				val_str = t3.ToString();
				v_class.set_id( id3 );
				v_class.set_value( val_str );

				val_str = t4.ToString();
				v_class.set_id( id4 );
				v_class.set_value( val_str );

				OutLog( "i=" + i.ToString() );
				t1 += 100;
				t2 += 200;
				t3 += 300;
				t4 += 500;
			}

		}
		// ---
		private void btnGetArrayVal_Click(object sender, System.EventArgs e)
		{
			get_id();		//  一度ＩＤ読込みして for Batch-mode API
			if( v_class.valid == false ) {
				return;
			}
			else {
				get_array_value_by_format();
			}
		}
		// ---
		private void setup_int4_list()
		{
			// Element i holds i+5, so 5000 entries give 5 through 5004.
			for( int i=0; i<MAX_ARRAY_SIZE; i++ ) {
				int4_list[i] = i+5;
			}
		}


		// ---
		// あらかじめ new_asizeに設定して使う
		private void btnSetArrayVal_Click(object sender, System.EventArgs e)
		{
			setup_int4_list();

			get_id();		//  一度ＩＤ読込みして for Batch-mode API
			if( v_class.valid == false ) {
				return;
			}
			// Four bytes per Int4 element: 5000 elements take 20000 bytes, and after btnChangeSize
			// 100 elements take 400 bytes holding 5 to 104.
			IntPtr byte_ptr = Marshal.AllocCoTaskMem( new_asize*4 );

			// AllocCoTaskMem does not clear memory, so this dump shows the buffer before the copy
			// and the next shows it after.
			eng_lib.hex_dump( "*Eng4Class* -- V btnSetArrayVal() ?? Alloc",
					byte_ptr, new_asize*4 );

			Marshal.Copy( int4_list, 0, byte_ptr, new_asize );

			eng_lib.hex_dump( "*Eng4Class* -- V btnSetArrayVal()", 
					byte_ptr, new_asize*4 );


			// set_value receives only the pointer, with no element count.
			if( v_class.set_value( byte_ptr ) < 0 ) {
				OutLog( "  !! set error" );
			}
			else {
				OutLog( "  set OK" );
			}
			Marshal.FreeCoTaskMem( byte_ptr );
		}

		// ----
		private void get_array_value_by_format()
		{
			long data_size;

			int  ires = 0;
			// Element count of the selected variable.
			data_size = v_class.size;
//---------------------------------------
			if( (v_class.format == DshLib.DSJD_LONG) ||
				(v_class.format == DshLib.DSJD_STRING) ) {

				// Formats L and A are skipped here.
				OutLog( "!! this variable : L or A , no operation" );
				return;
			}
//---------------------------------------
			// At least 32768 bytes, and room for every element of the largest (8-byte) formats.
			IntPtr byte_ptr = Marshal.AllocCoTaskMem( (int)Math.Max( 32768, data_size * 8 ) );

			// For size 5000 the buffer is Max(32768, 40000) = 40000 bytes; for size 100 it stays
			// at 32768.
			ires = v_class.get_value( byte_ptr );
			if( ires < 0 ) {
				OutLog( "!! v_class.get_value() error" );
			}
			else {
				disp_data_item.disp_item_data( byte_ptr, v_class.format, v_class.size );
			}

//---------------------------------------
			Marshal.FreeCoTaskMem( byte_ptr );
		}

		// ---------
		private void btnChangeSize_Click(object sender, System.EventArgs e)
		{
			// Set before resizing so that a later btnSetArrayVal sends exactly 100 ints, matching
			// the new array size.
			new_asize = 100;

			get_id();		//  一度ＩＤ読込みして for Batch-mode API
			int rc;
			rc = v_class.resize_array( new_asize );
			if( rc < 0 ) {
				OutLog( "!! v_class.resize_array() error" );
			}
		}

		// ---------
		// サイズ０の場合テストする必要あり
		private void btnChangeSizeZero_Click(object sender, System.EventArgs e)
		{
			get_id();		//  一度ＩＤ読込みして for Batch-mode API
			int rc;
			// new_asize is left unchanged here, so btnSetArrayVal still uses the previous count.
			rc = v_class.resize_array( 0 );
			if( rc < 0 ) {
				OutLog( "!! v_class.resize_array_ZERO() error" );
			}
		}
		// -----------
		private void setup_vid_list()
		{
			// Stored in descending order, 20007 down to 20000.
			list_vid[0] = 20007;      // vid
			list_vid[1] = 20006;
			list_vid[2] = 20005;
			list_vid[3] = 20004;
			list_vid[4] = 20003;
			list_vid[5] = 20002;
			list_vid[6] = 20001;
			list_vid[7] = 20000;

			// A separate DshV, so v_class's current id is left untouched. Each call writes the
			// same uint values to the eight vids.
			DshV v_t = new DshV();

			v_t.set_id( 20000 );
			v_t.set_value( (uint)201 );

			v_t.set_id( 20001 );
			v_t.set_value( (uint)200 );

			v_t.set_id( 20002 );
			v_t.set_value( (uint)3111 );

			v_t.set_id( 20003 );
			v_t.set_value( (uint)15829 );

			v_t.set_id( 20004 );
			v_t.set_value( (uint)15859 );

			v_t.set_id( 20005 );
			v_t.set_value( (uint)15812 );

			v_t.set_id( 20006 );
			v_t.set_value( (uint)15826 );

			v_t.set_id( 20007 );
			v_t.set_value( (uint)15808 );
			v_t.Dispose();
		}

		// -----------
		private void btnVidListSize_Click(object sender, System.EventArgs e)
		{
			// Int32.Parse throws on empty or non-numeric text.
			max_list_size = Int32.Parse( txtListSize.Text.Trim() );

			setup_vid_list();

			get_id();		//  一度ＩＤ読込みして for Batch-mode API

			int rc;
			// Applies to the variable bound by get_id just above.
			rc = v_class.resize_L_VidList( max_list_size );
			if( rc < 0 ) {
				OutLog( "resize_L_VidList() error" );
				return;
			}
			else {
				OutLog( "resize_L_VidList() OK" );
			}

		}

		// --------------
		private void btnSetListAll_Click(object sender, System.EventArgs e)
		{
			int vcount;
			vcount = Int32.Parse( txtVidCount.Text.Trim() );

			setup_vid_list();

			get_id();		//  一度ＩＤ読込みして for Batch-mode API			

			int rc;
			// Passes the whole eight-entry array together with the count read from txtVidCount.
			rc = v_class.set_L_VidList( list_vid,vcount ); 		 
			if( rc < 0 ) {
				OutLog( "set_L_VidList() error" );
				return;
			}
			else {
				OutLog( "set_L_VidList() OK" );
			}

		}

		// --------------
		private void btnSetListOne_Click(object sender, System.EventArgs e)
		{
			// Starting at 1 means a count of zero or less skips the loop and logs nothing. "OK" is
			// logged only if the last call returned exactly 0.
			int rc = 1;
			setup_vid_list();

			get_id();		//  一度ＩＤ読込みして for Batch-mode API			

			// Int32.Parse throws on non-numeric text. list_vid holds 8 entries, so a larger count
			// stops with an error at i=8.
			int vcount = Int32.Parse( txtVidCount.Text.Trim() );

			for( int i=0; i<vcount; i++ ) {
				// i is the list position. With a count of 3 the calls are (20007,0), (20006,1) and
				// (20005,2).
				rc = ( i < list_vid.Length ) ? v_class.set_L_VidList( list_vid[i],i ) : -1;	
				if( rc < 0 ) {
					OutLog( "set_L_VidList() error " +
								" i=" + i.ToString() );
					break;
				}
			}

			if( rc == 0 ) {
				OutLog( "set_L_VidList() OK" );
			}


		}

		// ---
		private void btnVidListSizeZero_Click(object sender, System.EventArgs e)
		{
			// Zero is also kept in the field for later use.
			max_list_size = 0;

			get_id();		//  一度ＩＤ読込みして for Batch-mode API

			int rc;
			rc = v_class.resize_L_VidList( max_list_size );
			if( rc < 0 ) {
				OutLog( "resize_L_VidListZero() error" );
				return;
			}
			else {
				OutLog( "resize_L_VidListero() OK" );
			}
		}
		// _______________

		/// <summary>
		/// 使用中のリソースをすべてクリーンアップします。
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// The designer's components are disposed only on an explicit Dispose, not during
			// finalization.
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
		#region Windows フォーム デザイナで生成されたコード
		/// <summary>
		/// デザイナ サポートに必要なメソッドです。このメソッドの内容を 
		/// コード エディタで変更しないでください。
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
			this.btnVset = new System.Windows.Forms.Button();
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
			this.btnQuit.Location = new System.Drawing.Point(164, 470);
			this.btnQuit.Name = "btnQuit";
			this.btnQuit.Size = new System.Drawing.Size(68, 23);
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
			this.label1.Size = new System.Drawing.Size(48, 16);
			this.label1.TabIndex = 51;
			this.label1.Text = "VID選択";
			// 
			// btnShowDgv
			// 
			this.btnShowDgv.BackColor = System.Drawing.Color.FromArgb(((System.Byte)(192)), ((System.Byte)(255)), ((System.Byte)(192)));
			this.btnShowDgv.Location = new System.Drawing.Point(8, 441);
			this.btnShowDgv.Name = "btnShowDgv";
			this.btnShowDgv.Size = new System.Drawing.Size(104, 23);
			this.btnShowDgv.TabIndex = 70;
			this.btnShowDgv.Text = "情報一覧表";
			this.btnShowDgv.UseVisualStyleBackColor = false;
			this.btnShowDgv.Click += new System.EventHandler(this.btnShowDgv_Click);
			// 
			// btnVset
			// 
			this.btnVset.Location = new System.Drawing.Point(128, 441);
			this.btnVset.Name = "btnVset";
			this.btnVset.Size = new System.Drawing.Size(104, 23);
			this.btnVset.TabIndex = 71;
			this.btnVset.Text = "Vset";
			this.btnVset.UseVisualStyleBackColor = true;
			this.btnVset.Click += new System.EventHandler(this.btnVset_Click);
			// 
			// btnChangeSize
			// 
			this.btnChangeSize.Location = new System.Drawing.Point(8, 307);
			this.btnChangeSize.Name = "btnChangeSize";
			this.btnChangeSize.Size = new System.Drawing.Size(104, 23);
			this.btnChangeSize.TabIndex = 75;
			this.btnChangeSize.Text = "配列ｻｲｽﾞ変更";
			this.btnChangeSize.Click += new System.EventHandler(this.btnChangeSize_Click);
			// 
			// btnSetArrayVal
			// 
			this.btnSetArrayVal.Location = new System.Drawing.Point(128, 278);
			this.btnSetArrayVal.Name = "btnSetArrayVal";
			this.btnSetArrayVal.Size = new System.Drawing.Size(104, 23);
			this.btnSetArrayVal.TabIndex = 74;
			this.btnSetArrayVal.Text = "配列ﾃﾞｰﾀ設定";
			this.btnSetArrayVal.Click += new System.EventHandler(this.btnSetArrayVal_Click);
			// 
			// btnGetArrayVal
			// 
			this.btnGetArrayVal.Location = new System.Drawing.Point(8, 278);
			this.btnGetArrayVal.Name = "btnGetArrayVal";
			this.btnGetArrayVal.Size = new System.Drawing.Size(104, 23);
			this.btnGetArrayVal.TabIndex = 73;
			this.btnGetArrayVal.Text = "配列ﾃﾞｰﾀ取得";
			this.btnGetArrayVal.Click += new System.EventHandler(this.btnGetArrayVal_Click);
			// 
			// btnChangeSizeZero
			// 
			this.btnChangeSizeZero.Location = new System.Drawing.Point(128, 307);
			this.btnChangeSizeZero.Name = "btnChangeSizeZero";
			this.btnChangeSizeZero.Size = new System.Drawing.Size(104, 23);
			this.btnChangeSizeZero.TabIndex = 76;
			this.btnChangeSizeZero.Text = "配列ｻｲｽﾞ=0";
			this.btnChangeSizeZero.Click += new System.EventHandler(this.btnChangeSizeZero_Click);
			// 
			// btnVidListSizeZero
			// 
			this.btnVidListSizeZero.Location = new System.Drawing.Point(128, 375);
			this.btnVidListSizeZero.Name = "btnVidListSizeZero";
			this.btnVidListSizeZero.Size = new System.Drawing.Size(104, 23);
			this.btnVidListSizeZero.TabIndex = 83;
			this.btnVidListSizeZero.Text = "Listｻｲｽﾞ 0";
			this.btnVidListSizeZero.Click += new System.EventHandler(this.btnVidListSizeZero_Click);
			// 
			// btnSetListOne
			// 
			this.btnSetListOne.Location = new System.Drawing.Point(8, 404);
			this.btnSetListOne.Name = "btnSetListOne";
			this.btnSetListOne.Size = new System.Drawing.Size(104, 23);
			this.btnSetListOne.TabIndex = 82;
			this.btnSetListOne.Text = "List vid1個設定";
			this.btnSetListOne.Click += new System.EventHandler(this.btnSetListOne_Click);
			// 
			// btnSetListAll
			// 
			this.btnSetListAll.Location = new System.Drawing.Point(128, 404);
			this.btnSetListAll.Name = "btnSetListAll";
			this.btnSetListAll.Size = new System.Drawing.Size(104, 23);
			this.btnSetListAll.TabIndex = 81;
			this.btnSetListAll.Text = "List 全vid設定";
			this.btnSetListAll.Click += new System.EventHandler(this.btnSetListAll_Click);
			// 
			// btnVidListSize
			// 
			this.btnVidListSize.Location = new System.Drawing.Point(8, 375);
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
			this.label4.Location = new System.Drawing.Point(75, 340);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(46, 11);
			this.label4.TabIndex = 91;
			this.label4.Text = "ﾘｽﾄｻｲｽﾞ";
			// 
			// txtListSize
			// 
			this.txtListSize.Location = new System.Drawing.Point(78, 354);
			this.txtListSize.Name = "txtListSize";
			this.txtListSize.Size = new System.Drawing.Size(28, 19);
			this.txtListSize.TabIndex = 90;
			this.txtListSize.Text = "8";
			this.txtListSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			// 
			// label3
			// 
			this.label3.AutoSize = true;
			this.label3.Font = new System.Drawing.Font("MS UI Gothic", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.label3.Location = new System.Drawing.Point(134, 340);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(33, 11);
			this.label3.TabIndex = 89;
			this.label3.Text = "VID数";
			// 
			// txtVidCount
			// 
			this.txtVidCount.Location = new System.Drawing.Point(137, 354);
			this.txtVidCount.Name = "txtVidCount";
			this.txtVidCount.Size = new System.Drawing.Size(28, 19);
			this.txtVidCount.TabIndex = 88;
			this.txtVidCount.Text = "8";
			this.txtVidCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			// 
			// formV
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(242, 490);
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
			this.Controls.Add(this.btnVset);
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
			this.Name = "formV";
			this.Text = "formV";
			this.Load += new System.EventHandler(this.formV_Load);
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formV_FormClosing);
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion

	}
}
