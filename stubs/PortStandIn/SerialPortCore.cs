// Stand-in for System.IO.Ports.SerialPort on Linux, where Mono's class never raises DataReceived
// and cannot open a pseudo-terminal. This is the behaviour; each program compiles in a class
// System.IO.Ports.SerialPort (stubs/SerialPort.cs, stubs/SerialPort.vb) that inherits it.
// A port name is a path: COM3 is the pseudo-terminal that socat links as COM3 in the working folder.
using System;
using System.ComponentModel;
using System.IO;
using System.IO.Ports;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text;
using System.Threading;

namespace PortStandIn
{
    public class SerialPortCore : Component
    {
        const int O_RDWR = 2, O_NOCTTY = 0x100, O_NONBLOCK = 0x800;

        [StructLayout(LayoutKind.Sequential)]
        struct PollFd { public int fd; public short events; public short revents; }

        [DllImport("libc", SetLastError = true)] static extern int open(string path, int flags);
        [DllImport("libc")] static extern int close(int fd);
        [DllImport("libc", SetLastError = true)] static extern IntPtr read(int fd, byte[] buffer, IntPtr count);
        [DllImport("libc", SetLastError = true)] static extern IntPtr write(int fd, byte[] buffer, IntPtr count);
        [DllImport("libc")] static extern int poll([In, Out] PollFd[] fds, UIntPtr count, int timeout);

        readonly StringBuilder received = new StringBuilder();
        volatile int handle = -1;

        public SerialPortCore(IContainer container)
        {
            container.Add(this);
        }

        public string PortName { get; set; } = "COM1";
        public int BaudRate { get; set; } = 9600;
        public int WriteTimeout { get; set; } = -1;
        public bool RtsEnable { get; set; }
        public bool DtrEnable { get; set; }
        public bool IsOpen { get { return handle >= 0; } }

        // The line states of a null-modem cable: CTS follows RTS, DSR and CD follow DTR.
        public bool CtsHolding { get { return IsOpen && RtsEnable; } }
        public bool DsrHolding { get { return IsOpen && DtrEnable; } }
        public bool CDHolding { get { return IsOpen && DtrEnable; } }

        public event SerialDataReceivedEventHandler DataReceived;
        public event SerialPinChangedEventHandler PinChanged;
        public event SerialErrorReceivedEventHandler ErrorReceived;

        /// <summary>
        /// The ports that exist: the COM* entries of the working folder that lead to a device.
        /// </summary>
        public static string[] GetPortNames()
        {
            return Directory.GetFileSystemEntries(".", "COM*").Where(File.Exists).Select(Path.GetFileName).OrderBy(n => n).ToArray();
        }

        public void Open()
        {
            if (IsOpen)
                throw new InvalidOperationException("The port is already open.");
            int fd = open(PortName, O_RDWR | O_NOCTTY | O_NONBLOCK);
            if (fd < 0)
                throw new IOException("The port '" + PortName + "' does not exist.");
            handle = fd;
            new Thread(() => Listen(fd)) { IsBackground = true }.Start();
        }

        /// <summary>
        /// The listening thread closes the handle once it sees the port closed.
        /// </summary>
        public void Close()
        {
            handle = -1;
        }

        public void Write(string text)
        {
            Send(Encoding.ASCII.GetBytes(text));
        }

        public void Write(char[] buffer, int offset, int count)
        {
            Send(Encoding.ASCII.GetBytes(buffer, offset, count));
        }

        public string ReadExisting()
        {
            lock (received)
            {
                string text = received.ToString();
                received.Clear();
                return text;
            }
        }

        public void DiscardInBuffer()
        {
            lock (received)
                received.Clear();
        }

        /// <summary>
        /// Writes go out at once, so there is nothing left to drop.
        /// </summary>
        public void DiscardOutBuffer()
        {
            if (!IsOpen)
                throw new InvalidOperationException("The port is closed.");
        }

        protected override void Dispose(bool disposing)
        {
            Close();
            base.Dispose(disposing);
        }

        void Send(byte[] data)
        {
            int fd = handle;
            if (fd < 0)
                throw new InvalidOperationException("The port is closed.");
            if ((long)write(fd, data, (IntPtr)data.Length) != data.Length)
                throw new TimeoutException("The write timed out.");
        }

        void Listen(int fd)
        {
            var buffer = new byte[4096];
            var fds = new[] { new PollFd { fd = fd, events = 1 } };
            while (handle == fd)
            {
                if (poll(fds, (UIntPtr)1, 50) <= 0 || handle != fd)
                    continue;
                long count = (long)read(fd, buffer, (IntPtr)buffer.Length);
                if (count <= 0)
                {
                    // The other end has hung up; wait until it is back or the port is closed.
                    Thread.Sleep(50);
                    continue;
                }
                lock (received)
                    received.Append(Encoding.ASCII.GetString(buffer, 0, (int)count));
                var handler = DataReceived;
                if (handler != null)
                    handler(this, (SerialDataReceivedEventArgs)Activator.CreateInstance(typeof(SerialDataReceivedEventArgs),
                        BindingFlags.Instance | BindingFlags.NonPublic, null, new object[] { SerialData.Chars }, null));
            }
            close(fd);
        }
    }
}
