/*
 * Builds a fixed-size dialog for picking a period of 1 to 10 seconds. The caller must set
 * cur_time_value and f_h before the form loads, because the Load handler reads cur_time_value and
 * OK sends to f_h. Enter works as OK and Esc works as Cancel.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace PrinoRix
{
    /// <summary>
    /// Dialog for the refresh period of a grid window (formDgv). OK sends message 3018 with the
    /// seconds in wParam to f_h; Cancel sends nothing.
    /// </summary>
    public class formTimerValue : Form
    {
        internal const int WM_TIMER_VALUE = 3018;        // formDgv.WndProc

        /// <summary>
        /// Values outside 1..10 are not rejected: they are clamped when the form loads.
        /// </summary>
        public int cur_time_value;              // seconds, shown when the dialog opens
        public IntPtr f_h;                      // window that gets the new value

        private NumericUpDown nudTime;

        public formTimerValue()
        {
            Label lbl = new Label();
            Button btnOK = new Button();
            Button btnCancel = new Button();
            nudTime = new NumericUpDown();

            this.SuspendLayout();
            lbl.AutoSize = true;
            lbl.Location = new Point(12, 16);
            lbl.Text = "周期時間 (秒)";

            // 0 would be a timer interval of 0 ms, which the timer refuses.
            nudTime.Location = new Point(110, 12);
            nudTime.Size = new Size(60, 19);
            nudTime.Minimum = 1;
            nudTime.Maximum = 10;

            btnOK.Location = new Point(14, 44);
            btnOK.Size = new Size(75, 23);
            btnOK.Text = "OK";
            btnOK.Click += new EventHandler(btnOK_Click);

            btnCancel.Location = new Point(95, 44);
            btnCancel.Size = new Size(75, 23);
            btnCancel.Text = "Cancel";
            btnCancel.DialogResult = DialogResult.Cancel;

            this.AutoScaleDimensions = new SizeF(6F, 12F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(184, 78);
            this.Controls.Add(lbl);
            this.Controls.Add(nudTime);
            this.Controls.Add(btnOK);
            this.Controls.Add(btnCancel);
            // Enter runs btnOK_Click just as a click on OK does.
            this.AcceptButton = btnOK;
            this.CancelButton = btnCancel;
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "formTimerValue";
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = "周期時間設定";
            // Load runs before the form is first shown, so values set on the fields after
            // construction are still picked up.
            this.Load += new EventHandler(formTimerValue_Load);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private void formTimerValue_Load(object sender, EventArgs e)
        {
            // Clamps into the spinner's range, which would throw on an out-of-range value. For
            // example 0 shows as 1 and 30 shows as 10.
            nudTime.Value = Math.Max(nudTime.Minimum, Math.Min(nudTime.Maximum, cur_time_value));
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // The NumericUpDown value is a decimal; the cast is exact because the spinner only
            // holds whole numbers from 1 to 10.
            WinAPI.SendMessage(f_h, WM_TIMER_VALUE, (int)nudTime.Value, 0);
            // Setting DialogResult also ends a modal ShowDialog with OK.
            this.DialogResult = DialogResult.OK;
            this.Close();
        }
    }
}
