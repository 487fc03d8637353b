' Stand-in for the RFID reader SDK spapi.URWSPAPI (vendor DLL), with only the members ConnectForm
' calls. It opens the link the arguments name: a serial port (RS-232C and Bluetooth by COM number,
' USB = the first USB serial port found) or a TCP connection (LAN). The result is a communication number from 1 up, or 0 when the
' link cannot be opened.
Namespace spapi
    Public Class URWSPAPI
        Private Shared ReadOnly Links As New List(Of IDisposable)

        Public Shared Function so_CommSetup(ByVal iInterface As Integer, ByVal iCom As Integer, ByVal iSpeed As Integer) As Integer
            Try
                Dim wName As String = If(iCom > 0, "COM" & iCom, IO.Ports.SerialPort.GetPortNames().FirstOrDefault(Function(p) p.Contains("USB") OrElse p.Contains("ACM")))
                Dim wPort As New IO.Ports.SerialPort(wName, If(iSpeed > 0, iSpeed, 115200))
                wPort.Open()
                Links.Add(wPort)
                Return Links.Count
            Catch ex As Exception
                Return 0
            End Try
        End Function

        Public Shared Function so_CommSetupIP(ByVal iInterface As Integer, ByVal sIP As String, ByVal iPort As Integer) As Integer
            Try
                Dim wClient As New Net.Sockets.TcpClient
                If Not wClient.ConnectAsync(sIP, iPort).Wait(2000) Then Return 0
                Links.Add(wClient)
                Return Links.Count
            Catch ex As Exception
                Return 0
            End Try
        End Function
    End Class
End Namespace
