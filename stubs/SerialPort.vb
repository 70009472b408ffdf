' Stand-in for System.IO.Ports.SerialPort, compiled into the Visual Basic program on Linux only;
' the behaviour is in PortStandIn/SerialPortCore.cs.
Namespace Global.System.IO.Ports
    Public Class SerialPort
        Inherits PortStandIn.SerialPortCore

        Public Sub New(ByVal container As System.ComponentModel.IContainer)
            MyBase.New(container)
        End Sub
    End Class
End Namespace
