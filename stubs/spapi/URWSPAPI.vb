' Stand-in for the RFID reader SDK spapi.URWSPAPI (vendor DLL), with only the members ConnectForm
' and DevArrange (so_ReadUII, reading one tag) call. It opens the link the arguments name: a serial port (RS-232C and Bluetooth by COM number,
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

        ' One tag read on the link iCommNo: the reader sends the tag's number (UII) as one text line.
        ' 0 when a number came within 2 seconds, else 1. Vibrator and buzzer are the reader's own signals.
        Public Shared Function so_ReadUII(ByVal iCommNo As Integer, ByVal bVibrator As Byte, ByVal bBuzzer As Byte, ByRef sUII As String) As Integer
            Try
                Dim wLink As Object = Links(iCommNo - 1)
                Dim wStream As IO.Stream = If(TypeOf wLink Is IO.Ports.SerialPort, wLink.BaseStream, wLink.GetStream())
                wStream.ReadTimeout = 2000
                sUII = New IO.StreamReader(wStream).ReadLine()
                Return If(String.IsNullOrEmpty(sUII), 1, 0)
            Catch ex As Exception
                Return 1
            End Try
        End Function
    End Class
End Namespace
