using System;
using System.Drawing;
using System.Windows.Forms;
using System.Runtime.InteropServices;

namespace PrinoRix
{
    /// <summary>
    /// WP monitor window: shows what the load, proc and unload WPs and the host-message handlers
    /// report, and holds the end-of-cycle reservation. class_wp_ope creates it once.
    /// Messages: wParam is an int, or an ANSI string that the sender frees as soon as SendMessage
    /// returns (so it is copied here at once); lParam is the port where one is given.
    /// </summary>
    public class formMonitor : Form
    {
        // text messages (wParam = ANSI string)
        internal const int WM_STATE          = 3003;     // WP state text
        internal const int WM_CYCLE_TIME     = 3006;     // "N sec"
        internal const int WM_RCPID          = 3008;
        internal const int WM_PRJID          = 3009;
        internal const int WM_CJID           = 3010;
        internal const int WM_CAR_USAGE      = 3011;
        internal const int WM_CAR_LOCATION   = 3012;
        internal const int WM_TERM_MSG       = 3015;     // S10F3 text
        internal const int WM_PT_TEXT        = 3030;     // port lParam: pt / dock / work
        internal const int WM_DOCK_TEXT      = 3031;
        internal const int WM_WORK_TEXT      = 3032;
        // number messages (wParam = int)
        internal const int WM_PORT_LAMP      = 3001;     // 0 empty, 1 arrived, 2 processed; lParam = port
        internal const int WM_COUNT          = 3004;     // completed carriers
        internal const int WM_CARID_INDEX    = 3007;     // -1 clear, 0..2
        internal const int WM_CONTROL_MODE   = 3013;     // 0 off-line, 1 on-line
        internal const int WM_ACCESS_MODE    = 3014;     // 0 manual, 1 auto
        const int WM_STEP_FIRST     = 3020;     // load start (wParam = port) ..
        const int WM_STEP_LAST      = 3028;     // .. unload
        internal const int WM_RESET          = 3029;

        static readonly string[] step_text = {
            "Load start", "Docked", "CARID read", "FOUP open", "SlotMap read",
            "Processing", "Process end", "FOUP close", "Unload" };

        private Label lblState, lblStep, lblCount, lblCycleTime, lblCarid;
        private Label lblRcpid, lblPrjid, lblCjid, lblUsage, lblLocation;
        private Label lblControl, lblAccess, lblTerm, lblAlarm;
        private Panel[] lampPort = new Panel[2];
        private Label[,] lblPort = new Label[2, 3];
        private Button btnEndRsv;
        private int row = 0;

        public formMonitor()
        {
            this.SuspendLayout();
            for (int p = 0; p < 2; p++)
            {
                GroupBox grp = new GroupBox();
                grp.Location = new Point(12 + p * 172, 8);
                grp.Size = new Size(164, 96);
                grp.Text = "Port " + (p + 1).ToString();
                lampPort[p] = new Panel();
                lampPort[p].BackColor = Color.DarkGray;
                lampPort[p].Location = new Point(10, 20);
                lampPort[p].Size = new Size(15, 13);
                grp.Controls.Add(lampPort[p]);
                for (int x = 0; x < 3; x++)
                {
                    lblPort[p, x] = new Label();
                    lblPort[p, x].Location = new Point(32, 18 + x * 24);
                    lblPort[p, x].Size = new Size(126, 16);
                    grp.Controls.Add(lblPort[p, x]);
                }
                this.Controls.Add(grp);
            }
            row = 112;
            lblState        = add_row("状態");
            lblStep         = add_row("工程");
            lblCount        = add_row("完了数");
            lblCycleTime    = add_row("ｻｲｸﾙ時間");
            lblCarid        = add_row("CARID");
            lblRcpid        = add_row("RCPID");
            lblPrjid        = add_row("PRJID");
            lblCjid         = add_row("CJID");
            lblUsage        = add_row("Usage");
            lblLocation     = add_row("Location");
            lblControl      = add_row("Control");
            lblAccess       = add_row("Access");
            lblTerm         = add_row("Terminal");
            lblAlarm        = add_row("Alarm");

            btnEndRsv = new Button();
            btnEndRsv.Location = new Point(12, row + 4);
            btnEndRsv.Size = new Size(120, 23);
            btnEndRsv.Text = "終了予約";
            btnEndRsv.Click += new EventHandler(btnEndRsv_Click);
            this.Controls.Add(btnEndRsv);

            this.AutoScaleDimensions = new SizeF(6F, 12F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(356, row + 36);
            this.AutoSize = true;                   // grows to fit when the font scales the rows
            // Closed by formMain at exit only; the WP threads keep sending here.
            this.ControlBox = false;
            this.FormBorderStyle = FormBorderStyle.FixedSingle;
            this.Name = "formMonitor";
            this.Text = "WP Monitor";
            this.FormClosed += new FormClosedEventHandler(formMonitor_FormClosed);
            this.ResumeLayout(false);
            this.PerformLayout();

            DshWpInfo.wp_monitor = this;
        }

        private Label add_row(string caption)
        {
            Label cap = new Label();
            cap.Location = new Point(12, row);
            cap.Size = new Size(72, 16);
            cap.Text = caption;
            Label val = new Label();
            val.Location = new Point(88, row);
            val.Size = new Size(256, 16);
            val.BorderStyle = BorderStyle.FixedSingle;
            this.Controls.Add(cap);
            this.Controls.Add(val);
            row += 20;
            return val;
        }

        private void formMonitor_FormClosed(object sender, FormClosedEventArgs e)
        {
            // class_wp_ope makes a new monitor on the next WP start.
            DshWpInfo.wp_monitor = null;
            class_wp_ope.f_monitor = null;
            class_form_info.reset_form_info(class_form_info.FX_WP);
        }

        /// <summary>
        /// The unload WP ends the cycle after the current carrier instead of loading the next one.
        /// </summary>
        private void btnEndRsv_Click(object sender, EventArgs e)
        {
            DshWpInfo.set_end_reservation();
            btnEndRsv.Enabled = false;
            lblState.Text = "終了予約";
        }

        private static string wp_text(IntPtr p)
        {
            if (p == IntPtr.Zero) return "";
            return Marshal.PtrToStringAnsi(p);
        }

        [System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name = "FullTrust")]
        protected override void WndProc(ref Message m)
        {
            // Truncated, not checked: for the text messages wParam is a pointer.
            int w = (int)m.WParam.ToInt64();
            int port = (int)m.LParam.ToInt64() - 1;     // port 1, 2 -> 0, 1

            switch (m.Msg)
            {
                case WM_STATE:          lblState.Text = wp_text(m.WParam); break;
                case WM_CYCLE_TIME:     lblCycleTime.Text = wp_text(m.WParam); break;
                case WM_RCPID:          lblRcpid.Text = wp_text(m.WParam); break;
                case WM_PRJID:          lblPrjid.Text = wp_text(m.WParam); break;
                case WM_CJID:           lblCjid.Text = wp_text(m.WParam); break;
                case WM_CAR_USAGE:      lblUsage.Text = wp_text(m.WParam); break;
                case WM_CAR_LOCATION:   lblLocation.Text = wp_text(m.WParam); break;
                case WM_TERM_MSG:       lblTerm.Text = wp_text(m.WParam); break;
                case (int)AL_MSG.ALC:      lblAlarm.Text = wp_text(m.WParam); break;

                case WM_PT_TEXT:
                case WM_DOCK_TEXT:
                case WM_WORK_TEXT:
                    if (port == 0 || port == 1)
                        lblPort[port, m.Msg - WM_PT_TEXT].Text = wp_text(m.WParam);
                    break;

                case WM_PORT_LAMP:
                    if (port == 0 || port == 1)
                        lampPort[port].BackColor = (w == 1) ? Color.Yellow : (w == 2) ? Color.Lime : Color.DarkGray;
                    break;

                case WM_COUNT:          lblCount.Text = w.ToString(); break;
                case WM_CARID_INDEX:    lblCarid.Text = (w < 0) ? "" : "CARID_0" + (w + 1).ToString(); break;
                case WM_CONTROL_MODE:   lblControl.Text = (w == 1) ? "ON-LINE" : "OFF-LINE"; break;
                case WM_ACCESS_MODE:    lblAccess.Text = (w == 1) ? "AUTO" : "MANUAL"; break;

                case WM_RESET:
                    lblStep.Text = "";
                    btnEndRsv.Enabled = (DshWpInfo.get_end_reservation() == 0);
                    break;

                default:
                    if (m.Msg >= WM_STEP_FIRST && m.Msg <= WM_STEP_LAST)
                    {
                        lblStep.Text = step_text[m.Msg - WM_STEP_FIRST];
                        if (m.Msg == WM_STEP_FIRST) lblStep.Text += " (port " + w.ToString() + ")";
                    }
                    break;
            }
            base.WndProc(ref m);
        }
    }
}
