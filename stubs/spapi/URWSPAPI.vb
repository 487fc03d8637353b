' Stand-in for the RFID reader SDK spapi.URWSPAPI (vendor DLL), with only the members ConnectForm
' and DevArrange (so_ReadUII, reading one tag) call. It opens the link the arguments name: a serial port (RS-232C and Bluetooth by COM number),
' the USB reader (interface 254 or 0: the first /dev/ttyUSB* or /dev/ttyACM* device, read as a plain stream of lines, since Mono's
' SerialPort.Open fails on a pseudo-terminal) or a TCP connection (LAN). The result is a communication number from 1 up, or 0 when the
' link cannot be opened. Each link keeps one reader, so lines that arrive together are read one by one.
Namespace spapi
    Public Class URWSPAPI
        Private Class Link
            Public Owner As IDisposable
            Public Reader As IO.StreamReader
            Public Pending As Threading.Tasks.Task(Of String)   'a line being read (kept when 2 seconds pass without one)
        End Class

        Private Shared ReadOnly Links As New List(Of Link)

        Private Shared Function AddLink(ByVal wOwner As IDisposable, ByVal wStream As IO.Stream) As Integer
            Links.Add(New Link With {.Owner = wOwner, .Reader = New IO.StreamReader(wStream)})
            Return Links.Count
        End Function

        Public Shared Function so_CommSetup(ByVal iInterface As Integer, ByVal iCom As Integer, ByVal iSpeed As Integer) As Integer
            Try
                If iInterface = 254 OrElse iInterface = 0 Then
                    Dim wDevice As String = {"ttyUSB*", "ttyACM*"}.SelectMany(Function(p) IO.Directory.GetFiles("/dev", p).OrderBy(Function(d) d)).First()
                    Dim wFile As New IO.FileStream(wDevice, IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.ReadWrite)
                    Return AddLink(wFile, wFile)
                End If
                Dim wPort As New IO.Ports.SerialPort("COM" & iCom, If(iSpeed > 0, iSpeed, 115200))
                wPort.Open()
                Return AddLink(wPort, wPort.BaseStream)
            Catch ex As Exception
                Return 0
            End Try
        End Function

        Public Shared Function so_CommSetupIP(ByVal iInterface As Integer, ByVal sIP As String, ByVal iPort As Integer) As Integer
            Try
                Dim wClient As New Net.Sockets.TcpClient
                If Not wClient.ConnectAsync(sIP, iPort).Wait(2000) Then Return 0
                Return AddLink(wClient, wClient.GetStream())
            Catch ex As Exception
                Return 0
            End Try
        End Function

        ' One tag read on the link iCommNo: the reader sends the tag's number (UII) as one text line.
        ' 0 when a number came within 2 seconds, else 1. Vibrator and buzzer are the reader's own signals.
        Public Shared Function so_ReadUII(ByVal iCommNo As Integer, ByVal bVibrator As Byte, ByVal bBuzzer As Byte, ByRef sUII As String) As Integer
            Try
                Dim wLink As Link = Links(iCommNo - 1)
                If wLink.Pending Is Nothing Then wLink.Pending = wLink.Reader.ReadLineAsync()
                If Not wLink.Pending.Wait(2000) Then Return 1
                sUII = wLink.Pending.Result
                wLink.Pending = Nothing
                Return If(String.IsNullOrEmpty(sUII), 1, 0)
            Catch ex As Exception
                Return 1
            End Try
        End Function
    End Class
End Namespace
