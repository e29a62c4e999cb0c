/*
 * Collects log text from across the program, shows it and writes it to a file. Callers use log,
 * which copies the string to unmanaged ANSI memory and sends message 3001 carrying that pointer to
 * the window stored by init_log. WndProc turns the pointer back into a string, shows it when
 * logging is On and always appends it, timestamped, to the log file. The tag field tracks the
 * form's life: 0 before load and after close, 1 once loaded, and only 2 lets the window close.
 */
using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.IO;

using DshFormLib;


namespace PrinoRix
{
    public partial class formLog : Form
    {
        /// <summary>
        /// Once the kept lines pass 3000, the oldest 500 are dropped and the text box is rebuilt.
        /// </summary>
        const int MAX_LOG_LINE = 3000;
        const int LOG_MARGINE = 500;
        private object syncObject = new object();

        public formMain fm;
        private int org_h, org_w;
        private int ofs_T, ofs_L;
        /// <summary>
        /// Margins measured at load: td_H and td_W are the form size minus the text box size, bd_H
        /// the distance from the button row to the form's bottom.
        /// </summary>
        private int td_H, bd_H, td_W;
        public int tag;

        string log_file = "Eng4ClassDemo.log";
        StreamWriter strm;
        /// <summary>
        /// Used here only as an ordered store of the displayed lines, from which the text box is
        /// rebuilt.
        /// </summary>
        static public ListBox LogList = new ListBox();
        static int log_count = 0;
        static IntPtr    h_log_form;
        static object syncObjectLog = new object();
        static public int dbg = 1;
        static public int dbg_N = 0;

        [StructLayout( LayoutKind.Sequential )]
        public struct TWP_CTBLK_MSG
        {
            //////////////////////////
            // CT_Block Message
            //////////////////////////
            public int stw;
            public int s;
            public int f;
        };

        //////////// process ////////////////

        public TWP_CTBLK_MSG[] load_ctblk;
        public int[,,] load_stw = new int[,,]
        {
            {  {1,3, 17} },

            {  {2,15,13} }
        };

        public formLog()
        {
            InitializeComponent();
        }

        private void formLog_Load(object sender, EventArgs e)
        {
            this.Left = 0;
            this.Top = 0;
            org_h = this.Height;
            org_w = this.Width;
            ofs_T = this.txtLog.Location.Y;
            ofs_L = this.txtLog.Location.X;

            // Example: a form 708 high with a 638-high text box gives td_H = 70, so resizing the
            // form to 808 makes the box 738 high.
            td_H = this.Height - this.txtLog.Height;
            td_W = this.Width - this.txtLog.Width;
            bd_H = this.Height - this.btnErase.Top;
            txtLog.Clear();
            cbLogOnOff.SelectedIndex = 1;
            // Opens the file relative to the working directory, replacing any earlier contents.
            strm = new StreamWriter( log_file );
            FormBorderStyle = FormBorderStyle.Sizable;
            tag = 1;
        }

        private void formLog_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Any close request is cancelled until tag is 2, so the window stays open when the
            // user closes it.
            if ( tag != 2 )
            {
                e.Cancel = true;
                return;
            }
            strm.Close();
            tag = 0;

        }

        private void formLog_Resize(object sender, EventArgs e)
        {
            // Until Load has measured the margins, and again after closing, tag is 0 and resizing
            // is skipped.
            if ( tag == 0 )
            {
                return;
            }

            this.txtLog.Height = this.Height - td_H;
            this.txtLog.Width = this.Width - td_W;
            this.btnErase.Top = this.Height - bd_H;
            this.label6.Top = this.Height - bd_H + 3;
            this.cbLogOnOff.Top = this.Height - bd_H;
            this.labCount.Top = this.Height - bd_H + 3;
            this.btnResetFile.Top = this.Height - bd_H;
        }

        [System.Security.Permissions.PermissionSet(
        System.Security.Permissions.SecurityAction.Demand,
        Name = "FullTrust")]
        protected override void WndProc(ref Message m)
        {
            string  str, tim;

            switch (m.Msg)
            {
                case 3001:
                    {
                        str = Marshal.PtrToStringAnsi( m.WParam );
                        if ( m.Msg == 3001 )
                        {
                            this.display_log( str );

                        }
                        tim  = "";
                        // Lines that are only a line break get no timestamp, so blank lines stay
                        // blank in the file.
                        if ( str != "\n" && str != "\r\n" )
                        {
                            tim = DateTime.Now.ToString( "yyyy/MM/dd HH:mm:ss.fff" ) + " ";
                        }

                        // The file receives every message even when display is Off, while labCount
                        // shows only the count of displayed lines.
                        strm.Write( tim + str );
                        strm.Flush();
                        labCount.Text = log_count.ToString();
                    }
                    break;
            }
            base.WndProc(ref m);
        }

        private void display_log( string str )
        {
            if ( cbLogOnOff.SelectedIndex == 1 )
            {
                txtLog.AppendText( str );
                log_count++;
                LogList.Items.Add( str );
                if ( LogList.Items.Count > MAX_LOG_LINE )
                {
                    for ( int i = 0 ; i < LOG_MARGINE ; ++i )
                    {
                        LogList.Items.RemoveAt( 0 );
                    }
                    txtLog.Clear();
                    // Hidden while rebuilding so the box is not redrawn for each appended line;
                    // with 3001 lines kept, 2501 are put back.
                    txtLog.Visible = false;
                    for ( int i = 0 ; i < LogList.Items.Count ; ++i )
                    {
                        txtLog.AppendText( LogList.Items[i].ToString() );
                    }
                    txtLog.Visible = true;
                }
            }
        }

        private void btnErase_Click(object sender, EventArgs e)
        {
            txtLog.Clear();
            // log_count is left unchanged, so labCount keeps counting from its earlier value.
            LogList.Items.Clear();
        }

        private void btnResetFile_Click(object sender, EventArgs e)
        {
            if ( Dlg.DlgConfirm( "ﾛｸﾞﾌｧｲﾙのﾘｾｯﾄ確認" , "リセットしてもよろしいですか ?" ) )
            {
                strm.Close();
                File.Delete( log_file );
                strm = new StreamWriter( log_file );
            }

        }
        public void init_log( IntPtr h_log )
        {
            h_log_form = h_log;
            return;
        }

        public void log( string str )
        {
            // Static switch: when dbg is 0, log sends nothing from any instance.
            if ( formLog.dbg == 0 )
            {
                return;
            }

            IntPtr  str_ptr;
            // The lock makes each allocate, send and free happen in turn across threads; the
            // buffer is freed only after SendMessage returns.
            lock ( syncObjectLog )
            {
                str_ptr = Marshal.StringToCoTaskMemAnsi( str );
                WinAPI.SendMessage( h_log_form , 3001 , str_ptr , 0 );
                Marshal.FreeCoTaskMem( str_ptr );
            }
        }

    }
}
