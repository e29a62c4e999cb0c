// Stand-in for the maker's dialog library: a text-input box and a yes/no confirmation, as plain WinForms dialogs.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace DshFormLib
{
    public static class Dlg
    {
        /// <summary>Asks for one line of text. result is set only on OK. Returns 0 for OK, -1 for Cancel.</summary>
        public static int DlgBox(string title, string prompt, string defaultText, ref string result)
        {
            using (Form f = new Form())
            {
                Label lbl = new Label();
                TextBox txt = new TextBox();
                Button btnOk = new Button();
                Button btnCancel = new Button();

                lbl.AutoSize = true;
                lbl.Location = new Point(12, 12);
                lbl.Text = prompt;

                txt.Location = new Point(12, 36);
                txt.Size = new Size(280, 19);
                txt.Text = defaultText;

                btnOk.Location = new Point(136, 66);
                btnOk.Size = new Size(75, 23);
                btnOk.Text = "OK";
                btnOk.DialogResult = DialogResult.OK;

                btnCancel.Location = new Point(217, 66);
                btnCancel.Size = new Size(75, 23);
                btnCancel.Text = "Cancel";
                btnCancel.DialogResult = DialogResult.Cancel;

                f.Text = title;
                f.ClientSize = new Size(304, 100);
                f.FormBorderStyle = FormBorderStyle.FixedDialog;
                f.MaximizeBox = false;
                f.MinimizeBox = false;
                f.StartPosition = FormStartPosition.CenterParent;
                f.AcceptButton = btnOk;
                f.CancelButton = btnCancel;
                f.Controls.Add(lbl);
                f.Controls.Add(txt);
                f.Controls.Add(btnOk);
                f.Controls.Add(btnCancel);

                if (f.ShowDialog() != DialogResult.OK) return -1;
                result = txt.Text;
                return 0;
            }
        }

        /// <summary>Asks a yes/no question. Returns true for Yes.</summary>
        public static bool DlgConfirm(string title, string text)
        {
            return MessageBox.Show(text, title, MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes;
        }
    }
}
