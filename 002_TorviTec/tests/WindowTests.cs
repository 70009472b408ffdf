using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using DevComponents.DotNetBar;
using static TorviTec.Tests.Rig;

namespace TorviTec.Tests
{
    /// <summary>
    /// Each test opens the real window anew, with no settings file and the sound off.
    /// </summary>
    public abstract class WindowTests : IDisposable
    {
        protected static readonly string IniFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TorviTec.ini");
        protected frmMain frm;
        readonly List<Process> readers = new List<Process>();

        protected WindowTests()
        {
            File.Delete(IniFile);
            Open();
        }

        protected void Open()
        {
            frm = new frmMain();
            frm.Show();
            Pump(100);
            Get<CheckBoxItem>("cbSound").Checked = false;
            Get<CheckBoxItem>("cbAutoOpenHTML").Checked = false;
        }

        public void Dispose()
        {
            frm.Dispose();
            readers.ForEach(StopReader);
        }

        protected T Get<T>(string name)
        {
            return Field<T>(frm, name);
        }

        /// <summary>
        /// The port's baud rate; the port is the program's own class, compiled into it.
        /// </summary>
        protected int BaudRate()
        {
            object port = Get<object>("SerialPort1");
            return (int)port.GetType().GetProperty("BaudRate").GetValue(port);
        }

        protected void Click(string button)
        {
            Get<Button>(button).PerformClick();
        }

        protected string[] Lines(string list = "InfoBox")
        {
            return Get<ListBox>(list).Items.Cast<object>().Select(o => o.ToString()).ToArray();
        }

        protected void Reader(string port, string tag, bool silent = false)
        {
            readers.Add(StartReader(port, tag, silent));
        }

        /// <summary>
        /// Connects over USB (the port chosen from the list) or Bluetooth, answering the
        /// Bluetooth question; returns the question's text.
        /// </summary>
        protected string Connect(string port, bool bluetooth = false)
        {
            Get<ComboBox>("cbConnection").SelectedIndex = bluetooth ? 0 : 1;
            var ports = Get<ComboBox>("cbComportBox");
            ports.SelectedIndex = ports.Items.Cast<object>().ToList().FindIndex(i => i.ToString().StartsWith(port + "|"));
            return Answer(() => Get<CheckBox>("cbConnect").Checked = true, DialogResult.OK);
        }

        /// <summary>
        /// Closes the window with Exit, answering Yes, as a user ends the program.
        /// </summary>
        protected void Exit()
        {
            Answer(() => Click("ExitItem"), DialogResult.Yes);
        }
    }
}
