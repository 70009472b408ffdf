/*
 * Builds the port dialog in code; the caller loads it from a SerialPort with SetComportSetting,
 * shows it, and copies the values back with GetComportSettings.
 */
using System;
using System.Drawing;
using System.IO.Ports;
using System.Windows.Forms;

namespace TorviTec
{
    /// <summary>
    /// The port settings dialog: the baud rate and write timeout that the program keeps.
    /// </summary>
    public partial class frmConfig : Form
    {
        ComboBox cbBaudRate;
        NumericUpDown spWriteTimeout;

        public frmConfig(frmMain main)
        {
            Text = "Port settings";
            cbBaudRate = new ComboBox { Location = new Point(130, 12), Width = 100 };
            // The box stays editable, so a rate outside this list can be typed; GetComportSettings
            // parses the text and throws FormatException if it is not a number.
            cbBaudRate.Items.AddRange(new object[] { "9600", "19200", "38400", "57600", "115200" });
            // Minimum -1 lets the spinner hold SerialPort.InfiniteTimeout; a port timeout above
            // 60000 makes SetComportSetting throw when it assigns Value.
            spWriteTimeout = new NumericUpDown { Minimum = -1, Maximum = 60000, Increment = 100, Location = new Point(130, 42), Width = 100 };
            Controls.Add(new Label { Text = "Baud rate:", Location = new Point(12, 15), AutoSize = true });
            Controls.Add(cbBaudRate);
            Controls.Add(new Label { Text = "Write timeout (ms):", Location = new Point(12, 45), AutoSize = true });
            Controls.Add(spWriteTimeout);
            frmInput.AddOkCancel(this, 78);
        }

        public void SetComportSetting(SerialPort port)
        {
            cbBaudRate.Text = port.BaudRate.ToString();
            spWriteTimeout.Value = port.WriteTimeout;
        }

        public void GetComportSettings(ref SerialPort port)
        {
            port.BaudRate = Convert.ToInt32(cbBaudRate.Text);
            port.WriteTimeout = (int)spWriteTimeout.Value;
        }
    }
}
