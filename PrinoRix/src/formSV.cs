/*
 * A test form for a DshSV object that handles SV variables, opened by a formMain owner. On load it
 * fills a combo box from the object's ID/name list. Each button handler first calls get_id, which
 * points the shared sv_class at the selected ID and checks that it is valid. The handler then
 * reads or writes one property or value and logs the result to the main form. Values pass to and
 * from DshSV through unmanaged CoTaskMem buffers that the handler frees after the call. A grid
 * view form can be opened, and a window message reports when it closes; closing this form flags
 * the grid view to close and disposes sv_class.
 */
using System;
using System.ComponentModel;
using System.Security.Permissions;
using System.Drawing;
using System.Windows.Forms;

using System.Runtime.InteropServices;

using DshEngClass;

namespace PrinoRix
{
	/// <summary>
	/// formSV の概要の説明です。
	/// </summary>
	public class formSV : System.Windows.Forms.Form
	{
		//----===============
		private const int MAX_ID = 20000;  // IDリスト型変数の最大値

		/// <summary>
		/// Returned by get_id when the variable is invalid, and checked by refresh_val; it equals
		/// UInt32.MaxValue, the same ID get_id passes to set_id when nothing is selected.
		/// </summary>
		public const uint UNDEFID = 0xFFFFFFFF;

		/// <summary>
		/// Size of int4_list and the starting element count new_asize for array writes;
		/// btnChangeSize_Click lowers new_asize to 100.
		/// </summary>
		private const int MAX_ARRAY_SIZE = 256; 

		//-------------
		private formMain  fm;
		/// <summary>
		/// Number of entries get_id_list returned at load; cbId holds exactly this many names, in
		/// the same order.
		/// </summary>
		private int       id_count;
		/// <summary>
		/// Parallel to name_list: index i of both arrays describes the same variable, and both are
		/// filled by get_id_list up to MAX_ID entries.
		/// </summary>
		private uint[]    id_list = new uint[MAX_ID];       // 値／ID プルダウンリスト用
		private string[]  name_list = new string[MAX_ID];

		//----- for demo get/set value of array
		private int   new_asize = MAX_ARRAY_SIZE;
		/// <summary>
		/// Filled by setup_int4_list; only its first new_asize elements are copied out in
		/// btnSetArrayVal_Click.
		/// </summary>
		private int[] int4_list = new int[MAX_ARRAY_SIZE];  

		//---------------
		//  DSH Eng class
		//---------------
		private DshSV   sv_class;      // TEST: DshSVclass

		// DSH grid view
		private formDgv       f_dgv;

		// total count var id
		private int   max_list_size = 8;
		/// <summary>
		/// Holds the VIDs pushed into an L variable's linked list; setup_vid_list writes only
		/// indexes 0 to 4999, leaving the rest of the 8000 slots untouched.
		/// </summary>
		private uint[]  list_vid = new uint[8000];

		
		/// <summary>
		/// Owned designer components, released in Dispose(bool).
		/// </summary>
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
		internal System.Windows.Forms.Button btnGetArrayVal;
		internal System.Windows.Forms.Button btnSetArrayVal;
		internal System.Windows.Forms.Button btnChangeSize;
		internal System.Windows.Forms.Button btnChangeSizeZero;
		internal System.Windows.Forms.Button btnSetupEventEnabled;
		internal System.Windows.Forms.Button btnVidListSize;
		internal System.Windows.Forms.Button btnSetListAll;
		internal System.Windows.Forms.Button btnSetListOne;
		internal System.Windows.Forms.Button btnVidListSizeZero;
		private System.Windows.Forms.TextBox txtVidCount;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.TextBox txtListSize;
		//
		public formSV()
		{
			//
			// Windows フォーム デザイナ サポートに必要です。
			//
			InitializeComponent();
		}



		// *********************************************
		//    Form_LOAD event handler 
		// *********************************************

		private void formSV_Load(object sender, System.EventArgs e)
		{
			// The cast requires the owner to be a formMain and throws InvalidCastException
			// otherwise; fm is later used for placement and to re-enable its btnSv on close.
			fm      = (formMain) Owner;
		
			this.Top  = 0;
			// Places this form against the owner's right edge, e.g. owner Left 100 and Width 300
			// gives Left 400.
			this.Left = fm.Left + fm.Width;

			// get DSH class object
			sv_class   = new DshSV(0);

			// get sv   id list
			id_count = sv_class.get_id_list(id_list, name_list, MAX_ID) ;

			// Cleared before refilling so combo indexes stay aligned with id_list and name_list.
			cbId.Items.Clear();
			if( id_count > 0 )
			{
				for(int i=0; i<id_count; i++)
				{
					cbId.Items.Add( name_list[i] );
				}
				// Changing the index from -1 to 0 raises SelectedIndexChanged, which already runs
				// refresh_val once before the explicit call below.
				cbId.SelectedIndex = 0;
			}
			// With no IDs nothing is selected, so get_id returns UNDEFID and txtVal is left as it
			// is.
			refresh_val();

			//  max get array size
			new_asize = MAX_ARRAY_SIZE;

			// The handler for this button has an empty body, so the button is kept disabled.
			btnSetupEventEnabled.Enabled = false;
		}


		// *********************************************
		//    Form_ClosingEventHandler  event handler
		// *********************************************

		private void formSV_FormClosing(object sender, FormClosingEventArgs e)
		{
			// Only sets a flag on a grid view that is still open; when none is open, f_dgv is null
			// and nothing happens.
			post_closing();   // close grid view

			// delete DSH class object
			sv_class.Dispose();

			// Gives control back to the owner and clears this form's FX_SV entry in
			// class_form_info.
			fm.btnSv.Enabled = true;
			class_form_info.reset_form_info(class_form_info.FX_SV); 
		}


		// *********************************************
		//          btn Clicled  event handler
		// *********************************************

		private void btnQuit_Click(object sender, System.EventArgs e)
		{
			Close ();
		}

		// *********************************************
		//            OutLog to  Main form 
		// *********************************************

		private void OutLog(string str)
		{
			// Goes through the static formMain.fm, not the fm field, and adds a newline to every
			// message.
			formMain.fm.OutLog( str + "\n");  	
		} 

		// *********************************************
		//            get id from 
		// *********************************************
		private uint get_id()
		{
			// cbId is filled in the same order as id_list and name_list, so its selected index
			// maps into both arrays. With nothing selected no variable has the id, so sv_class is
			// invalid.
			uint	id = ( cbId.SelectedIndex < 0 ) ? UInt32.MaxValue : id_list[cbId.SelectedIndex];

			// The valid flag read below is the result of this call, so each handler must call
			// get_id before it reads any other sv_class property.
			sv_class.set_id( id );

			if( !sv_class.valid )
			{
				OutLog("!! svid invalid");
				return UNDEFID;
			}
			// Reached only when the ID is valid, which requires a selection, so SelectedIndex is a
			// real index here.
			OutLog ("** svid = " + id.ToString () + " " + name_list[cbId.SelectedIndex]);

			// The four linked-VID list buttons are enabled only for format L and disabled
			// for every other format.
			if( sv_class.format == DshLib.DSJD_LONG )
			{
				btnVidListSize.Enabled = true;
				btnVidListSizeZero.Enabled = true;
				btnSetListOne.Enabled  = true;
				btnSetListAll.Enabled  = true;
			}else
			{
				btnVidListSize.Enabled = false;
				btnVidListSizeZero.Enabled = false;
				btnSetListOne.Enabled  = false;
				btnSetListAll.Enabled  = false;
			}

			return id;
		}


		// *********************************************
		//            get sv list 
		// *********************************************

		private	 void   btnGetList_Click(object sender, System.EventArgs e)
		{
			// get_id also logs the current SVID and updates the L-list buttons before the listing.
			OutLog("----- SVID List -----");

			get_id();
			// Re-reads into the same arrays that get_id indexes through cbId; the combo box itself
			// is not refilled.
			int count = sv_class.get_id_list(id_list, name_list, MAX_ID);
			for(int i=0; i<count; i++)
			{
				// The index is padded to 3 columns and the ID to 5 columns, so the logged rows
				// line up.
				OutLog("   " +  DshLib.LeftPad(i.ToString(), 3) + 
					      ". = " + DshLib.LeftPad(id_list[i].ToString(), 5) + 
					      " " + name_list[i] + "\n");
			}
		}

		// ************  Get all info test same as DGV  *************

		private void btnGetAll_Click(object sender, System.EventArgs e)
		{
			get_id();
			// Passes the shared object by reference to the same dump routine the grid view uses.
			disp_v_info.disp_DshSV( ref sv_class);
		}


		// **********  get val  name   with get_name() method *********


		private void btnGetName_Click(object sender, System.EventArgs e)
		{
			get_id();
			if( !sv_class.valid )  return;

			OutLog("    vname = " + sv_class.name  );
		}


		// *********************************************
		//            btn Clicled  event handler
		// *********************************************
		private	 void	btnSetVal_Click(object sender, System.EventArgs e)
		{
			get_id();
			if( !sv_class.valid )  return;
		
			// get user value & convert format data
			string		str = txtVal.Text;
			// Converts the text into unmanaged data in the variable's own format; the buffer is
			// freed after set_value, whether it succeeded or failed.
			IntPtr        val = DshLib.StringToFormatData(str, sv_class.format );
			
			// A negative return means the value was rejected; zero or positive counts as success.
			if( sv_class.set_value(val) < 0 )
			{
				OutLog("  !! set error");
				
			}else
			{
				OutLog("  set OK");
			}
			Marshal.FreeCoTaskMem(val);
		}

		//-------------------
		//        value
		//-------------------

		private	 void	btnGetVal_Click(object sender, System.EventArgs e)
		{
			get_id();
			if( !sv_class.valid )  return;

			string		str;

			// Renders the raw value pointer as text according to the variable's format.
			str = DshLib.ptr_to_string(sv_class.value, sv_class.format); 
			OutLog("    value   = " +  str);

			// Only variables with linked VIDs have a positive count; their VID list is printed
			// after the value itself.
			if( sv_class.list_vcount > 0)
			{
				OutLog("      - LIST items - v count = " + sv_class.list_vcount.ToString() );
				disp_v_info.disp_linked_var( sv_class.list_vcount, sv_class.list_vid_list, 0);
			}

			//----
			get_value_by_format();
		}

		// -----------------------------------------
		//      get value by [data format]
		// -----------------------------------------

		private void    get_value_by_format()
		{
			
			// Every output local starts at a default, so unmatched formats still reach the result
			// check with ret still 0.
			Byte    u1_val=0;
			SByte	i1_val=0;
			UInt16	u2_val=0;
			Int16   i2_val=0;
			UInt32  u4_val=0;
			Int32   i4_val = 0;				
			UInt64  u8_val=0;
			Int64   i8_val=0;

			float	f4_val=0;
			double	f8_val=0;

			bool	x_val=false;

			string  type_name="";
			string  val_str="";
			int     ret=0;

			OutLog("==== get_value() method ====");

			// Each format calls the get_value overload of matching width. BYTE and U1 both read a
			// Byte, and LONG and I4 both read an Int32.
			switch( sv_class.format)
			{
				case DshLib.DSJD_LONG  :  
					type_name = "L";
					ret = sv_class.get_value(out i4_val);
					val_str = i4_val.ToString();
				    break;

				case DshLib.DSJD_BYTE  :  
					type_name = "B";
					ret = sv_class.get_value(out u1_val);
					val_str = u1_val.ToString();
				    break;

				case DshLib.DSJD_BOOLEAN  :  
					type_name = "BOOLEAN";
					ret = sv_class.get_value(out x_val);
					val_str = x_val.ToString();
				    break;


				case DshLib.DSJD_STRING  :  
					type_name = "A";
					ret = sv_class.get_value( out val_str);
				    break;

				case DshLib.DSJD_U1  :  
					type_name = "U1";
					ret = sv_class.get_value(out u1_val);
					val_str = u1_val.ToString();
				    break;

				case DshLib.DSJD_I1  :  
					type_name = "I1";
					ret = sv_class.get_value(out i1_val);
					val_str = i1_val.ToString();
				    break;

				case DshLib.DSJD_U2  :  
					type_name = "U2";
					ret = sv_class.get_value(out u2_val);
					val_str = u2_val.ToString();
				    break;

				case DshLib.DSJD_I2  :  
					type_name = "I2";
					ret = sv_class.get_value(out i2_val);
					val_str = i2_val.ToString();
				    break;


				case DshLib.DSJD_U4  :  
					type_name = "U4";
					ret = sv_class.get_value(out u4_val);
					val_str = u4_val.ToString();
				    break;

				case DshLib.DSJD_I4  :  
					type_name = "I4";
					ret = sv_class.get_value(out i4_val);
					val_str = i4_val.ToString();
				    break;

				case DshLib.DSJD_U8  :  
					type_name = "U8";
					ret = sv_class.get_value(out u8_val);
					val_str = u8_val.ToString();
				    break;

				case DshLib.DSJD_I8  :  
					type_name = "I8";
					ret = sv_class.get_value(out i8_val);
					val_str = i8_val.ToString();
				    break;


				case DshLib.DSJD_F4  :  
					type_name = "F4";
					ret = sv_class.get_value(out f4_val);
					val_str = f4_val.ToString();
				    break;

				case DshLib.DSJD_F8  :  
					type_name = "F8";
					ret = sv_class.get_value(out f8_val);
					val_str = f8_val.ToString();
				    break;

				// An unlisted format skips get_value, so ret stays 0 and the method logs "value
				// not set".
				default:  
				    break;

			}
			// The return code has three cases: negative is an error, 0 means no value has been
			// stored, and positive prints the value with its type name padded to 10 characters.
			if(ret < 0)
			{
				OutLog(" !! ID or format error ");
				return;
			}
			if( ret == 0)
			{
				OutLog(" >> value not set");
				return;
			}

			OutLog("    " + type_name.PadRight(10) + "value = " + val_str);
		}

		// *********************************************
		//    get var  nominal value with get_nominal() method
		// *********************************************

		private void btnGetNominal_Click(object sender, System.EventArgs e)
		{
			uint   id = get_id();
			// Sets the ID again to the value get_id returned, so the validity check below tests
			// that ID.
			sv_class.set_id(id);
			if( !sv_class.valid )  return;

			string  str;
			str = DshLib.ptr_to_string(sv_class.nominal, sv_class.format); 
			OutLog("    nominal = " +  str);
		}

		// ---------- MIN value  -----------

		private void btnGetMin_Click(object sender, System.EventArgs e)
		{
			get_id();
			if( !sv_class.valid )  return;

			string  str;

			str = DshLib.ptr_to_string(sv_class.min_value, sv_class.format); 
			OutLog("    min     = " +  str);
		}



		// ---------- MAX value  -----------

		private void btnGetMax_Click(object sender, System.EventArgs e)
		{
			get_id();
			if( !sv_class.valid )  return;

			string  str;

			str = DshLib.ptr_to_string(sv_class.max_value, sv_class.format); 
			OutLog("    max     = " +  str);
		}

		// ---------- Get fmt + varname value  -----------

		private void btnGetFormat_Click(object sender, System.EventArgs e)
		{
			uint id = get_id();
			sv_class.set_id(id);
			if( !sv_class.valid )  return;

			OutLog("    vname = " +  sv_class.name );
			// HSMS.get_ic_name turns the format code into its display name.
			OutLog("    fmt   = " + HSMS.get_ic_name ( sv_class.format ) );
		}


		// ---------- Get array size  -----------

		private void btnGetArraySize_Click(object sender, System.EventArgs e)
		{
			get_id();
			if( !sv_class.valid )  return;

			// size is the element count of the variable's array.
			OutLog("    size    = " +  sv_class.size.ToString()  );
		}


		// ---------------------------------------------
		//   check val  with check_val() method          
		// ---------------------------------------------
		private void btnCheckVal_Click(object sender, System.EventArgs e)
		{
			get_id();
			if( !sv_class.valid )  return;
		
			// get user value & convert format data
			string		str = txtVal.Text;
			IntPtr        val = DshLib.StringToFormatData(str, sv_class.format );

			// Return codes: 0 means within min and max, -2 below the minimum, -3 above the
			// maximum, and any other value is logged as an ID error.
			int           check = sv_class.check_value( val);
			if( check == 0 )
			{
				OutLog("        min >= val <= max");
			}else
			if( check == -2 )
			{
				OutLog("        min < val");
			}else
			if( check == -3 )
			{
				OutLog("        val > max");
			}else
			{
				OutLog("  !! id error");
			}
			Marshal.FreeCoTaskMem(val);
		}

		// --------------------------------------------
		//     Get units with get_unit() method
		// --------------------------------------------

		private void btnGetUnits_Click(object sender, System.EventArgs e)
		{
			get_id();
			if( !sv_class.valid )  return;

			OutLog("    units = " + sv_class.units  );
		}

		// *********************************************
		//          btn Clicled  event handler
		// *********************************************
		private void cbId_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			refresh_val();
		}

		/// <summary>
		/// Runs at load and on every selection change, so txtVal holds the current value before Set
		/// or Check is pressed.
		/// </summary>
		private void refresh_val()
		{
			uint   id = get_id();
			if( id == UNDEFID )  return;

			// get & refresh current val to txtVal
			txtVal.Text = DshLib.ptr_to_string(sv_class.value, sv_class.format);
		}

		private void btnShowDgv_Click(object sender, System.EventArgs e)
		{
			// A new grid view is created on each click; the button stays disabled until
			// WM_DGV_CLOSED arrives, so only one view is open from this form at a time.
			f_dgv           = new formDgv();
			f_dgv.f_caller  = this;
			// Puts the grid view in SV mode.
			f_dgv.set_XDGV( formDgv.XDGV_SV);

			btnShowDgv.Enabled = false;

			f_dgv.Show();

		}


	
		// --------------------------------------------
		//      post closing +    formDgv
		// --------------------------------------------
		// Post close f_dgv; close flag = 1

		private void post_closing()
		{
			// The grid view reads close_flag; f_dgv is cleared on WM_DGV_CLOSED, so only a live
			// view is flagged.
			if(f_dgv != null)  f_dgv.close_flag = 1;
		}  		

		
		// --------------  get dgv closed message  ----------------
		[PermissionSet(SecurityAction.Demand, Name = "FullTrust")]
		protected override void WndProc(ref Message m)
		{
			// Only WM_DGV_CLOSED is handled here; every message, this one included, still goes on
			// to base.WndProc.
			switch (m.Msg)
			{
				case formDgv.WM_DGV_CLOSED:    // formDgv closed
					btnShowDgv.Enabled = true;    //  re-enable btn
					f_dgv = null;
					break;

			}
			base.WndProc(ref m);
		}


		// --------------------------------------            
		//   Array val  get and set addr           
		// --------------------------------------            
		private void btnGetArrayVal_Click(object sender, System.EventArgs e)
		{
			get_id();
			if( !sv_class.valid )  return;

			get_array_value_by_format();
		}


		// --------------------------------------            
		private void setup_int4_list()
		{
			// Fills the whole buffer with i+5, giving 5, 6, ... 260 for indexes 0 to 255.
			for(int  i=0; i< MAX_ARRAY_SIZE; i++)
			{
				int4_list[i] = i+5;
			}
		}
	

		// ----------   Set Array val -----------            
		private void btnSetArrayVal_Click(object sender, System.EventArgs e)
		{
			// The test data is rebuilt on every click, before the ID check.
			setup_int4_list();

			get_id();
			if( !sv_class.valid )  return;

			// allocate mem 
			IntPtr		mem;
			// 4 bytes per Int32: 256 elements take 1024 bytes, or 400 bytes after
			// btnChangeSize_Click sets new_asize to 100.
			mem  = Marshal.AllocCoTaskMem( new_asize * 4);

			// int4_list[] -->  byte_mem
			Marshal.Copy(int4_list, 0, mem, new_asize );
		
			// check object
			eng_lib.hex_dump("*Eng4Class* -- SV btnSetArrayVal()",mem, new_asize * 4 );

			// sv set_value
			if( sv_class.set_value(mem) < 0 )
			{
				OutLog("  !! set error");
			}else
			{
				OutLog("  set OK");
			}
			Marshal.FreeCoTaskMem(mem);
		}


		// ----------   get Array val by format -----------            
		private void    get_array_value_by_format()
		{
			int    ret=0;
			
			// if also STRING then ERROR check
			// if num then get_value(), but str then get_text()

			if( (sv_class.format == DshLib.DSJD_LONG) || (sv_class.format == DshLib.DSJD_STRING) )
			{
				// The array path is meant for numeric arrays only, so L lists and A strings are
				// refused before any memory is allocated.
				OutLog("!! this variable : L or A , no operation");
				return;
			}

			IntPtr		vmem;
			// A fixed 32768-byte buffer receives the data; disp_item_data then reads it using the
			// variable's format and element count.
			vmem  = Marshal.AllocCoTaskMem( 32768 );

			ret   = sv_class.get_value(vmem);
			if( ret < 0)
			{
				OutLog("!! sv_class.get_value() error");

			}else
			{
				 disp_data_item.disp_item_data( vmem, sv_class.format, sv_class.size);
			}

			Marshal.FreeCoTaskMem( vmem);
			
		}






		// *********************************************
		//    resize array
		// *********************************************

		private void btnChangeSize_Click(object sender, System.EventArgs e)
		{
			// Also changes how many elements later array writes copy out.
			new_asize = 100;
			
			get_id();
			int   ret = sv_class.resize_array(new_asize );
			if( ret < 0)
			{
				OutLog("!! sv_class.resize_array() error");
			}
		}

		// ---------- size 0 -----------

		private void btnChangeSizeZero_Click(object sender, System.EventArgs e)
		{
			get_id();
			// Only the variable is resized; new_asize keeps its last value.
			int   ret = sv_class.resize_array(0 );
			if( ret < 0)
			{
				OutLog("!! sv_class.resize_array_ZERO() error");
			}
		}


		// *********************************************
		//   S/PEd   test
		// *********************************************

		private void btnSetupEventEnabled_Click(object sender, System.EventArgs e)
		{
		}



		// total count var id
		//  VIDs = 20000 - 24999
		private void setup_vid_list()
		{
			// Index i holds 20000 + i, e.g. list_vid[0] = 20000 and list_vid[4999] = 24999.
			for(int i=0; i< 5000; i++)
			{
				list_vid[i] = 20000 + (uint) i;
			}
		}

		//--------------------------------
		// total count size setup (list size)
		//--------------------------------
		private void btnVidListSize_Click(object sender, System.EventArgs e)
		{
			// int.Parse throws FormatException if the text is not a whole number; the value is
			// kept in max_list_size.
			max_list_size = int.Parse( txtListSize.Text.Trim() );

			setup_vid_list();

			get_id();
			// Sets the L variable's linked-VID list to max_list_size entries.
			int   ret = sv_class.resize_L_VidList(max_list_size);
			if( ret < 0 )
			{
				OutLog("resize_L_VidList() error");
				return;
			}
		  	OutLog("resize_L_VidList() OK");
		}


		//--------------------------------
		// set all items 
		//--------------------------------

		private void btnSetListAll_Click(object sender, System.EventArgs e)
		{
			int	vid_count = int.Parse( txtVidCount.Text.Trim() );

			setup_vid_list();

			get_id();
			// Passes the whole array with a count, so only the first vid_count entries are meant
			// to be used.
			int   ret = sv_class.set_L_VidList( list_vid, vid_count);
			if( ret < 0 )
			{
				OutLog("set_L_VidList() error");
				return;
			}
		  	OutLog("set_L_VidList() OK");
		}

		//--------------------------------
		// set one by one item 
		//--------------------------------

		private void btnSetListOne_Click(object sender, System.EventArgs e)
		{
			// Starts at 1, so if the count is 0 or less the loop never runs and "OK" is not
			// logged.
			int    ret = 1;

			setup_vid_list();

			get_id();
			int	   vid_count = int.Parse( txtVidCount.Text.Trim() );
			for(int i=0; i<vid_count; i++)
			{
				// This overload stores one VID at position i, e.g. i = 2 stores 20002 at slot 2.
				ret = sv_class.set_L_VidList( list_vid[i], i);
				if( ret < 0 )
				{
					OutLog("set_L_VidList() error  i=" + i.ToString());
					break;
				}
			}
			// Success is logged only when the last call returned exactly 0; a positive last return
			// logs nothing.
			if( ret == 0)
			{
		  		OutLog("set_L_VidList() OK");
			}
		}

		//--------------------------------
		// total count size ZERO setup  (list size)
		//--------------------------------
		private void btnVidListSizeZero_Click(object sender, System.EventArgs e)
		{
			// Also overwrites the stored size that btnVidListSize_Click set.
			max_list_size = 0;

			get_id();
			int   ret = sv_class.resize_L_VidList(max_list_size);
			if( ret < 0 )
			{
				OutLog("resize_L_VidListZero() error");
				return;
			}
		  	OutLog("resize_L_VidListero() OK");
		}

		


		/// <summary>
		/// Releases only the designer components; sv_class is disposed in the FormClosing handler
		/// instead.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		// Windows フォーム デザイナで生成されたコード 
		#region Windows フォーム デザイナで生成されたコード
		/// <summary>
		/// デザイナ サポートに必要なメソッドです。このメソッドの内容を
		/// コード エディタで変更しないでください。
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(formSV));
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
			this.btnGetArrayVal = new System.Windows.Forms.Button();
			this.btnSetArrayVal = new System.Windows.Forms.Button();
			this.btnChangeSize = new System.Windows.Forms.Button();
			this.btnChangeSizeZero = new System.Windows.Forms.Button();
			this.btnSetupEventEnabled = new System.Windows.Forms.Button();
			this.btnVidListSize = new System.Windows.Forms.Button();
			this.btnSetListAll = new System.Windows.Forms.Button();
			this.btnSetListOne = new System.Windows.Forms.Button();
			this.btnVidListSizeZero = new System.Windows.Forms.Button();
			this.txtVidCount = new System.Windows.Forms.TextBox();
			this.label3 = new System.Windows.Forms.Label();
			this.label4 = new System.Windows.Forms.Label();
			this.txtListSize = new System.Windows.Forms.TextBox();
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
			this.btnQuit.Location = new System.Drawing.Point(179, 440);
			this.btnQuit.Name = "btnQuit";
			this.btnQuit.Size = new System.Drawing.Size(53, 23);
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
			this.label1.Text = "SVID選択";
			// 
			// btnShowDgv
			// 
			this.btnShowDgv.BackColor = System.Drawing.Color.FromArgb(192, ((byte)(255)), 192);
			this.btnShowDgv.Location = new System.Drawing.Point(8, 440);
			this.btnShowDgv.Name = "btnShowDgv";
			this.btnShowDgv.Size = new System.Drawing.Size(104, 23);
			this.btnShowDgv.TabIndex = 69;
			this.btnShowDgv.Text = "情報一覧表";
			this.btnShowDgv.UseVisualStyleBackColor = false;
			this.btnShowDgv.Click += new System.EventHandler(this.btnShowDgv_Click);
			// 
			// btnGetArrayVal
			// 
			this.btnGetArrayVal.Location = new System.Drawing.Point(8, 277);
			this.btnGetArrayVal.Name = "btnGetArrayVal";
			this.btnGetArrayVal.Size = new System.Drawing.Size(104, 23);
			this.btnGetArrayVal.TabIndex = 70;
			this.btnGetArrayVal.Text = "配列ﾃﾞｰﾀ取得";
			this.btnGetArrayVal.Click += new System.EventHandler(this.btnGetArrayVal_Click);
			// 
			// btnSetArrayVal
			// 
			this.btnSetArrayVal.Location = new System.Drawing.Point(128, 277);
			this.btnSetArrayVal.Name = "btnSetArrayVal";
			this.btnSetArrayVal.Size = new System.Drawing.Size(104, 23);
			this.btnSetArrayVal.TabIndex = 71;
			this.btnSetArrayVal.Text = "配列ﾃﾞｰﾀ設定";
			this.btnSetArrayVal.Click += new System.EventHandler(this.btnSetArrayVal_Click);
			// 
			// btnChangeSize
			// 
			this.btnChangeSize.Location = new System.Drawing.Point(8, 306);
			this.btnChangeSize.Name = "btnChangeSize";
			this.btnChangeSize.Size = new System.Drawing.Size(104, 23);
			this.btnChangeSize.TabIndex = 72;
			this.btnChangeSize.Text = "配列ｻｲｽﾞ変更";
			this.btnChangeSize.Click += new System.EventHandler(this.btnChangeSize_Click);
			// 
			// btnChangeSizeZero
			// 
			this.btnChangeSizeZero.Location = new System.Drawing.Point(128, 306);
			this.btnChangeSizeZero.Name = "btnChangeSizeZero";
			this.btnChangeSizeZero.Size = new System.Drawing.Size(104, 23);
			this.btnChangeSizeZero.TabIndex = 73;
			this.btnChangeSizeZero.Text = "配列ｻｲｽﾞ=0";
			this.btnChangeSizeZero.Click += new System.EventHandler(this.btnChangeSizeZero_Click);
			// 
			// btnSetupEventEnabled
			// 
			this.btnSetupEventEnabled.Location = new System.Drawing.Point(8, 337);
			this.btnSetupEventEnabled.Name = "btnSetupEventEnabled";
			this.btnSetupEventEnabled.Size = new System.Drawing.Size(104, 23);
			this.btnSetupEventEnabled.TabIndex = 74;
			this.btnSetupEventEnabled.Text = "VList CE設定例";
			this.btnSetupEventEnabled.Click += new System.EventHandler(this.btnSetupEventEnabled_Click);
			// 
			// btnVidListSize
			// 
			this.btnVidListSize.Location = new System.Drawing.Point(8, 376);
			this.btnVidListSize.Name = "btnVidListSize";
			this.btnVidListSize.Size = new System.Drawing.Size(104, 23);
			this.btnVidListSize.TabIndex = 75;
			this.btnVidListSize.Text = "Listｻｲｽﾞ変更";
			this.btnVidListSize.Click += new System.EventHandler(this.btnVidListSize_Click);
			// 
			// btnSetListAll
			// 
			this.btnSetListAll.Location = new System.Drawing.Point(128, 405);
			this.btnSetListAll.Name = "btnSetListAll";
			this.btnSetListAll.Size = new System.Drawing.Size(104, 23);
			this.btnSetListAll.TabIndex = 76;
			this.btnSetListAll.Text = "List 全vid設定";
			this.btnSetListAll.Click += new System.EventHandler(this.btnSetListAll_Click);
			// 
			// btnSetListOne
			// 
			this.btnSetListOne.Location = new System.Drawing.Point(8, 405);
			this.btnSetListOne.Name = "btnSetListOne";
			this.btnSetListOne.Size = new System.Drawing.Size(104, 23);
			this.btnSetListOne.TabIndex = 77;
			this.btnSetListOne.Text = "List vid1個設定";
			this.btnSetListOne.Click += new System.EventHandler(this.btnSetListOne_Click);
			// 
			// btnVidListSizeZero
			// 
			this.btnVidListSizeZero.Location = new System.Drawing.Point(128, 376);
			this.btnVidListSizeZero.Name = "btnVidListSizeZero";
			this.btnVidListSizeZero.Size = new System.Drawing.Size(104, 23);
			this.btnVidListSizeZero.TabIndex = 78;
			this.btnVidListSizeZero.Text = "Listｻｲｽﾞ 0";
			this.btnVidListSizeZero.Click += new System.EventHandler(this.btnVidListSizeZero_Click);
			// 
			// txtVidCount
			// 
			this.txtVidCount.Location = new System.Drawing.Point(202, 351);
			this.txtVidCount.Name = "txtVidCount";
			this.txtVidCount.Size = new System.Drawing.Size(28, 19);
			this.txtVidCount.TabIndex = 80;
			this.txtVidCount.Text = "8";
			this.txtVidCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			// 
			// label3
			// 
			this.label3.AutoSize = true;
			this.label3.Font = new System.Drawing.Font("MS UI Gothic", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.label3.Location = new System.Drawing.Point(199, 337);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(33, 11);
			this.label3.TabIndex = 81;
			this.label3.Text = "VID数";
			// 
			// label4
			// 
			this.label4.AutoSize = true;
			this.label4.Font = new System.Drawing.Font("MS UI Gothic", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.label4.Location = new System.Drawing.Point(140, 337);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(46, 11);
			this.label4.TabIndex = 83;
			this.label4.Text = "ﾘｽﾄｻｲｽﾞ";
			// 
			// txtListSize
			// 
			this.txtListSize.Location = new System.Drawing.Point(143, 351);
			this.txtListSize.Name = "txtListSize";
			this.txtListSize.Size = new System.Drawing.Size(28, 19);
			this.txtListSize.TabIndex = 82;
			this.txtListSize.Text = "8";
			this.txtListSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			// 
			// formSV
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
			this.Controls.Add(this.btnSetupEventEnabled);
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
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.Name = "formSV";
			this.Text = "formSV";
			this.Load += new System.EventHandler(this.formSV_Load);
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formSV_FormClosing);
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion
	}
}
