// Stand-in for System.IO.Ports.SerialPort, compiled into the C# program on Linux only; the
// behaviour is in PortStandIn/SerialPortCore.cs.
using System.ComponentModel;

namespace System.IO.Ports
{
    public class SerialPort : PortStandIn.SerialPortCore
    {
        public SerialPort(IContainer container) : base(container)
        {
        }
    }
}
