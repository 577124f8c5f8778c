''' <summary>
''' main.SerPort. Mono's SerialPort throws NotImplementedException when ReceivedBytesThreshold is
''' set and never raises DataReceived, so this port keeps the threshold itself, and main's
''' TimerReceive moves a reply into Recbuf once that many bytes are waiting.
''' </summary>
Public Class SerialPortMono
    Inherits System.IO.Ports.SerialPort

    Public Shadows Property ReceivedBytesThreshold As Integer = 1

    Public Sub New(container As System.ComponentModel.IContainer)
        MyBase.New(container)
    End Sub
End Class
