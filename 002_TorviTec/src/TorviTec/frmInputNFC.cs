using System.Drawing;
using System.Windows.Forms;

namespace TorviTec
{
    /// <summary>
    /// The NFC write dialog: a URI prefix (cbURL holds MyItems) and the rest of the address.
    /// </summary>
    public partial class frmInputNFC : Form
    {
        internal ComboBox cbURL;
        internal TextBox txtURL;

        public frmInputNFC(frmMain main)
        {
            Text = "Write NFC";
            cbURL = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Location = new Point(12, 12), Width = 110 };
            txtURL = new TextBox { Location = new Point(128, 12), Width = 150 };
            Controls.Add(cbURL);
            Controls.Add(txtURL);
            frmInput.AddOkCancel(this, 48);
        }

        /// <summary>
        /// Selects the longest prefix that text starts with, or the first one when none does, and
        /// puts the rest of text in txtURL.
        /// </summary>
        public void SetNFCText(string text)
        {
            MyItem prefix = null;
            foreach (MyItem item in cbURL.Items)
            {
                if (text.StartsWith(item.Name) && (prefix == null || item.Name.Length > prefix.Name.Length))
                    prefix = item;
            }

            if (prefix == null)
            {
                cbURL.SelectedIndex = 0;
                txtURL.Text = text;
            }
            else
            {
                cbURL.SelectedItem = prefix;
                txtURL.Text = text.Substring(prefix.Name.Length);
            }
        }
    }
}
