using System.Drawing;
using System.Windows.Forms;

namespace TorviTec
{
    /// <summary>
    /// The send timeout dialog: the time in milliseconds that a command waits for its reply. It
    /// becomes a timer interval, so it is at least 1.
    /// </summary>
    public partial class frmInput : Form
    {
        internal NumericUpDown spCommandDelay;

        public frmInput()
        {
            Text = "Send Timeout";
            spCommandDelay = new NumericUpDown { Minimum = 1, Maximum = 60000, Increment = 100, Value = 3000, Location = new Point(100, 12), Width = 100 };
            Controls.Add(new Label { Text = "Timeout (ms):", Location = new Point(12, 14), AutoSize = true });
            Controls.Add(spCommandDelay);
            AddOkCancel(this, 48);
        }

        /// <summary>
        /// Lays out a dialog with OK and Cancel at top; Enter and Escape press them.
        /// </summary>
        internal static void AddOkCancel(Form dialog, int top)
        {
            var ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Location = new Point(116, top) };
            var cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(200, top) };
            dialog.Controls.Add(ok);
            dialog.Controls.Add(cancel);
            dialog.AcceptButton = ok;
            dialog.CancelButton = cancel;
            dialog.ClientSize = new Size(290, top + 36);
            dialog.FormBorderStyle = FormBorderStyle.FixedDialog;
            dialog.StartPosition = FormStartPosition.CenterParent;
            dialog.MinimizeBox = false;
            dialog.MaximizeBox = false;
        }
    }
}
