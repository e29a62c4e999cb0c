/*
 * Edits the limit entries of one variable chosen from a list, and switches limit-event monitoring
 * on or off. On load the form fills the variable list and builds three rows of id, lower and upper
 * text boxes. Picking a variable calls get_id, which points the shared obj_info at that variable,
 * then reads its stored entries back into the rows. The set, get and delete buttons each call
 * get_id first and then act on obj_info. The event callback is static, so the monitoring state and
 * its handler are not tied to any one instance of the form.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Runtime.InteropServices;

using DshEngClass;


namespace PrinoRix
{
    public partial class formLIMIT : Form
    {
        /// <summary>
        /// Capacity of the parallel id and name arrays handed to get_id_list.
        /// </summary>
        private const int   MAX_ID  = 10000;
        public const uint   UNDEFID = 0xffffffff;
        /// <summary>
        /// Number of entry rows built by init_limit_control; set_limit_info accepts counts from 1
        /// up to this value.
        /// </summary>
        const int   MAX_LMTID = 3;
        const int   W_TEXT_LMT = 40;
        const int   H_TEXT_LMT = 19;
        const int   W_TEXT2_LMT = 64;
        /// <summary>
        /// The three column X offsets match the designer's LimitID, Lowerdb and Upperdb labels, so
        /// each box sits under its heading.
        /// </summary>
        const int   LX_ID = 25;
        const int   LX_LOW = 89;
        const int   LX_UPP = 177;
        const int   LY_ID = 54;
        const int   DY_TEXT_LMT = 24;

        formMain    fm;
        uint[]      id_list = new uint[MAX_ID];
        string[]    name_list = new string[MAX_ID];
        /// <summary>
        /// Last id chosen by get_id; the get and delete handlers pass it to obj_info.
        /// </summary>
        uint        id;
        int         id_count;
        DshLimit                        obj_info;
        DshV                            vid_info;


        private TextBox[]               txtIdList = new TextBox[MAX_LMTID];
        private TextBox[]               txtLowList = new TextBox[MAX_LMTID];
        private TextBox[]               txtUppList = new TextBox[MAX_LMTID];


        public formLIMIT()
        {
            InitializeComponent();
        }

        private void formLIMIT_Load(object sender, EventArgs e)
        {
            // Owner must be a formMain; the form then opens at the top of the screen, flush with
            // the owner's right edge.
            fm = ( ( formMain )this.Owner );
            this.Top = 0;
            this.Left = fm.Left + fm.Width;
            obj_info = new DshLimit();
            vid_info = new DshEngClass.DshV();
            // get_id_list fills id_list and name_list in step and returns how many it filled, so
            // index i of cbId maps to id_list[i].
            id_count = vid_info.get_id_list( id_list , name_list , MAX_ID );
        
            // Must run before cbId.SelectedIndex is set: that fires cbId_SelectedIndexChanged,
            // whose refresh_val writes to these text boxes and to obj_info, both of which have to
            // exist by then.
            init_limit_control();

            cbId.Items.Clear();
            cbCount.SelectedIndex = 0;
            if ( id_count > 0 )
            {
                for ( int i = 0 ; i < id_count ; ++i  )
                {
                    cbId.Items.Add( name_list[i] );
                }
                cbId.SelectedIndex = 0;
            }

            // The monitor flag is static, so a monitor started from an earlier opening of this
            // form is shown as running.
            if ( DshEngClass.DshLimit.event_monitor_state )
            {
                btnEnable.Enabled = false;
                btnDisable.Enabled = true;
            }
            else
            {
                btnEnable.Enabled = true;
                btnDisable.Enabled = false;
            }
            OutLog( "" );
        }

        private void formLIMIT_FormClosing( object sender , FormClosingEventArgs e )
        {
            this.obj_info.Dispose();
            this.vid_info.Dispose();
            // Hands control back to the owner: its limit button becomes usable again and the form
            // record for this window is reset.
            fm.btnLimit.Enabled = true;
            class_form_info.reset_form_info( class_form_info.FX_LIMIT );
        }

        private void btnQuit_Click( object sender , EventArgs e )
        {
            this.Close();
        }

        private void OutLog( string str)
        {
            formMain.fm.OutLog( str + "\n" );
        }
        /// <summary>
        /// Returns UNDEFID when nothing is selected; otherwise it also points obj_info at the
        /// chosen id and logs it, which is why every button handler calls it before touching
        /// obj_info.
        /// </summary>
        private uint get_id()
        {
            if ( cbId.SelectedIndex < 0 )
            {
                id = UNDEFID;
                return id;
            }
            id = id_list[cbId.SelectedIndex];
            obj_info.set_id( id );
            OutLog( "** vid = " + id.ToString() + " " + name_list[ cbId.SelectedIndex ] );
            return id;
        }

        private void disp_info()
        {
            disp_limit_info.disp_DshLimit( ref obj_info );
            OutLog( "" );
        }

        int set_limit_info()
        {
            int     ei = 0;
            int     cnt;
            int     limit_id;
            // The format is read before clear, so the text-to-data conversions below use the
            // format the variable already had.
            int     format = obj_info.format;
            IntPtr  valUpp_ptr, valLow_ptr;

            // Throws FormatException if the combo text is not a number; the list offers 0 to 10,
            // but only 1 to 3 pass the range test because there are only three rows.
            cnt = Convert.ToInt32( cbCount.Text , 10 );
            if ( cnt <= 0 || cnt > MAX_LMTID )
            {
                return ( -1 );
            }

            // Entries are rebuilt from scratch; if a later row fails to parse, the rows added
            // before it remain in obj_info.
            obj_info.clear();
            for ( int j = 0 ; j < cnt ; ++j )
            {
                // An id box that holds no number stops the set like a bad count.
                if ( !int.TryParse( txtIdList[j].Text , out limit_id ) )
                {
                    return ( -1 );
                }
                valUpp_ptr  = DshLib.StringToFormatData( txtUppList[j].Text , format );
                valLow_ptr  = DshLib.StringToFormatData( txtLowList[j].Text , format );
                
                obj_info.add_limitid( limit_id , valUpp_ptr , valLow_ptr );

                // Both buffers are released right after add_limitid, so each pair lives only for
                // that one call.
                Marshal.FreeCoTaskMem( valUpp_ptr );
                Marshal.FreeCoTaskMem( valLow_ptr );
            }

            return ( ei );
        }

        private void btnSetVLimit_Click(object sender , EventArgs e)
        {
            if ( get_id() == UNDEFID )
            {
                return;
            }
            if ( set_limit_info() < 0 )
            {
                OutLog( "  !! set error" );
                return;
            }

            // get_id has set the target id and set_limit_info the entries, so set writes them as
            // one batch; the result code is logged and the stored data redisplayed.
            int     ei = obj_info.set();
            OutLog( " obj_info.set() ei = " + ei.ToString() ) ;
            disp_info();
        }

        private void btnGetVLimt_Click(object sender , EventArgs e)
        {

            if ( get_id() == UNDEFID )
            {
                return;
            }
            int     ei = obj_info.get( id );
            OutLog( "  ojb_info.get() ei = " + ei.ToString()  );
            // Only a zero result leads to a display.
            if ( ei == 0 )
            {
                disp_info();
            }
        }

        private void btnDeVLimit_Click( object sender , EventArgs e )
        {
            if ( get_id() == UNDEFID )
            {
                return;
            }

            int     ei = obj_info.delete( id );
            OutLog( "  obj_info.delete() ei = " + ei.ToString()  );
            OutLog( "    vid = " + this.cbId.Text + " limit data deleted" );
            OutLog( "" );
        }

        private void btnEnable_Click(object sender, EventArgs e)
        {
            DshLimit.start_event_monitor(limit_event);

            btnEnable.Enabled = false;
            btnDisable.Enabled = true;
        }

        private void btnDisable_Click(object sender, EventArgs e)
        {
            DshLimit.stop_event_monitor();

            btnEnable.Enabled = true;
            btnDisable.Enabled = false;
        }
        /// <summary>
        /// Kept in a static field so this one delegate instance stays referenced while the class is
        /// loaded, whichever form instance started the monitor.
        /// </summary>
        static DshCallback.DshLimitEventHandle  limit_event =
            new DshCallback.DshLimitEventHandle(limit_event_handler);

        /// <summary>
        /// Logs each limit event: the name comes from a new DshV built for vid, and value is read
        /// as an ANSI string.
        /// </summary>
        static void limit_event_handler(uint vid,IntPtr value,int direction)
        {
            DshEngClass.DshV    v;
            string              val;
            v = new DshEngClass.DshV(vid);

            val = Marshal.PtrToStringAnsi(value);
            formMain.fm.OutLog("!!!!! Limit Event received vid=" +
            v.name  + "(" + vid + ")" );
            formMain.fm.OutLog("      value=" + val + " direction=" + direction );
        }

        private void init_limit_control()
        {
            Point   pt = new Point();
            for ( int i = 0 ; i < MAX_LMTID ; ++i )
            {
                this.txtIdList[i] = new System.Windows.Forms.TextBox();
                this.txtIdList[i].Name = "txtId" + ( i+1).ToString();
                this.txtIdList[i].Width = W_TEXT_LMT;
                this.txtIdList[i].Height = H_TEXT_LMT;
                this.txtIdList[i].TextAlign = HorizontalAlignment.Center;
                pt.X = LX_ID;
                // Rows step down 24 pixels each: row 2 sits at Y = 54 + 2 * 24 = 102 inside the
                // group box.
                pt.Y = LY_ID + i * DY_TEXT_LMT;
                this.txtIdList[i].Location = pt;
                this.grpSet.Controls.Add( this.txtIdList[i]);


                this.txtLowList[i] = new System.Windows.Forms.TextBox();
                this.txtLowList[i].Name = "txtLow" + (i + 1).ToString();
                // The lower box is wider (64) than the id and upper boxes (40).
                this.txtLowList[i].Width = W_TEXT2_LMT;
                this.txtLowList[i].Height = H_TEXT_LMT;
                this.txtLowList[i].TextAlign = HorizontalAlignment.Center;
                pt.X = LX_LOW;
                pt.Y = LY_ID + i * DY_TEXT_LMT ;
                this.txtLowList[i].Location = pt;
                this.grpSet.Controls.Add( this.txtLowList[i]);

                this.txtUppList[i] = new System.Windows.Forms.TextBox();
                this.txtUppList[i].Name = "txtUpp" + (i + 1).ToString();
                this.txtUppList[i].Width = W_TEXT_LMT;
                this.txtUppList[i].Height = H_TEXT_LMT;
                this.txtUppList[i].TextAlign = HorizontalAlignment.Center;
                pt.X = LX_UPP;
                pt.Y = LY_ID + i * DY_TEXT_LMT ;
                this.txtUppList[i].Location = pt;
                this.grpSet.Controls.Add( this.txtUppList[i]);
            }
        }
        private void cbId_SelectedIndexChanged(object sender, EventArgs e)
        {
            refresh_val();
        }

        private void refresh_val()
        {
            int     n;

            // The count is reset first, so nothing stale shows when no variable is selected.
            this.cbCount.SelectedIndex = 0;
            uint    id = get_id();
            if ( id == UNDEFID )
            {
                return;
            }
            obj_info.get( id );
            // n serves both as the cbCount index, which works because item k holds the text k, and
            // as the row count, so it has to stay within 0 to 3 for the text box arrays.
            n = obj_info.count;

            this.cbCount.SelectedIndex = n;
            // Blanks all three rows so rows past n keep no values from the previous variable.
            clear_limit_text();
            int     format = obj_info.format;
            for ( int i = 0 ; i < n ; ++i )
            {
                this.txtIdList[i].Text = obj_info.id_list[i].ToString();
                this.txtUppList[i].Text = DshLib.DshPtrToFmtDataString(
                    obj_info.upper_db[i] ,
                    format ,
                    1 );
                this.txtLowList[i].Text = DshLib.DshPtrToFmtDataString(
                    obj_info.lower_db[i] ,
                    format ,
                    1 );
            }
        }

        private void clear_limit_text()
        {
            for ( int i = 0 ; i < MAX_LMTID ; ++i )
            {
                this.txtIdList[i].Text = "";
                this.txtLowList[i].Text = "";
                this.txtUppList[i].Text = "";
            }
        }
    }
}
