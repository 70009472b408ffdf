using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;

[assembly: Xunit.CollectionBehavior(DisableTestParallelization = true)]

namespace TorviTec.Tests
{
    /// <summary>
    /// What the tests use to drive the real window: the reader stand-in on a port of the working
    /// folder, the answers to the program's dialogs, and its private parts by name.
    /// </summary>
    static class Rig
    {
        static readonly string StartReaderScript = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "stubs", "start-reader"));
        const BindingFlags Private = BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public;

        /// <summary>
        /// Starts the reader stand-in on port with the tag given ("" for none), or a port whose
        /// reader never answers when silent is set.
        /// </summary>
        public static Process StartReader(string port, string tag, bool silent = false)
        {
            File.Delete(port);
            var start = silent
                ? new ProcessStartInfo("socat", "pty,raw,echo=0,link=" + port + " EXEC:\"sleep 120\"")
                : new ProcessStartInfo("bash", "\"" + StartReaderScript + "\" " + port + " " + tag);
            start.UseShellExecute = false;
            Process reader = Process.Start(start);
            DateTime until = DateTime.Now.AddSeconds(10);
            while (!File.Exists(port) && DateTime.Now < until)
                Thread.Sleep(50);
            Thread.Sleep(300);
            return reader;
        }

        /// <summary>
        /// Ends socat as a user does, so that it removes its link.
        /// </summary>
        public static void StopReader(Process reader)
        {
            if (!reader.HasExited)
                Process.Start("kill", reader.Id.ToString()).WaitForExit();
            reader.WaitForExit();
        }

        public static T Field<T>(object owner, string name)
        {
            return (T)owner.GetType().GetField(name, Private).GetValue(owner);
        }

        public static object Call(object owner, string name, params object[] args)
        {
            return owner.GetType().GetMethod(name, Private).Invoke(owner, args);
        }

        public static void Pump(int ms)
        {
            DateTime until = DateTime.Now.AddMilliseconds(ms);
            while (DateTime.Now < until)
            {
                Application.DoEvents();
                Thread.Sleep(10);
            }
        }

        /// <summary>
        /// Clicks a check box as the mouse does: it toggles and raises Click.
        /// </summary>
        public static void ClickBox(CheckBox box)
        {
            typeof(CheckBox).GetMethod("OnClick", Private).Invoke(box, new object[] { EventArgs.Empty });
        }

        /// <summary>
        /// Runs action and answers the first dialog it opens: fill (if given) fills it in, then it
        /// closes with result; a file dialog takes fileName and presses its Open or Save button.
        /// Returns the text of a message box, or the dialog's caption.
        /// </summary>
        public static string Answer(Action action, DialogResult result, Action<Form> fill = null, string fileName = null)
        {
            string shown = null;
            var watch = new System.Windows.Forms.Timer { Interval = 200 };
            watch.Tick += (sender, e) =>
            {
                Form dialog = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Modal && f.Visible);
                if (dialog == null)
                    return;
                if (fileName != null)
                {
                    ComboBox name = dialog.Controls.OfType<ComboBox>().FirstOrDefault(c => c.DropDownStyle == ComboBoxStyle.DropDown);
                    Button ok = dialog.Controls.OfType<Button>().FirstOrDefault(b => b.Text == "Open" || b.Text == "Save");
                    if (name == null || ok == null)
                        return;
                    watch.Stop();
                    name.Text = fileName;
                    ok.PerformClick();
                    return;
                }
                watch.Stop();
                FieldInfo text = dialog.GetType().GetField("msgbox_text", Private);
                shown = text == null ? dialog.Text : (string)text.GetValue(dialog);
                if (fill != null)
                    fill(dialog);
                dialog.DialogResult = result;
            };
            watch.Start();
            try
            {
                action();
            }
            finally
            {
                watch.Dispose();
            }
            return shown;
        }
    }
}
