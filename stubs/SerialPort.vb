' Stand-in for three behaviours of System.IO.Ports.SerialPort under Mono on Linux: Mono never raises
' DataReceived there, its Open always sets DTR, which fails on a pseudo-terminal (no modem lines),
' and its ReadExisting blocks until data comes when nothing waits. This class inherits the real port,
' raises DataReceived itself when bytes are waiting, where the port has no modem lines opens it
' without DTR, and returns "" from ReadExisting when nothing waits, as .NET's does.
Public Class SerialPort
    Inherits System.IO.Ports.SerialPort

    Public Shadows Event DataReceived As System.IO.Ports.SerialDataReceivedEventHandler
    Private pollTimer As System.Threading.Timer

    Public Sub New()
        pollTimer = New System.Threading.Timer(AddressOf PollForData, Nothing, 50, 50)
    End Sub

    Private Sub PollForData(ByVal state As Object)
        Try
            If IsOpen AndAlso BytesToRead > 0 Then
                RaiseEvent DataReceived(Me, Nothing)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Shadows Function ReadExisting() As String
        If BytesToRead = 0 Then
            Return ""
        End If
        Return MyBase.ReadExisting()
    End Function

    ''' <summary>
    ''' Opens the port with DTR as set. Where setting it fails for want of modem lines, the port is
    ''' opened again through Mono's own port stream without touching DTR or RTS.
    ''' </summary>
    Public Shadows Sub Open()
        Try
            MyBase.Open()
        Catch ex As System.IO.IOException
            Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static
            Dim streamType As Type = GetType(System.IO.Ports.SerialPort).Assembly.GetType("System.IO.Ports.SerialPortStream")
            If streamType Is Nothing Then
                Throw
            End If
            Dim fd As Integer = CInt(streamType.GetMethod("open_serial", flags).Invoke(Nothing, New Object() {PortName}))
            If fd = -1 OrElse Not CBool(streamType.GetMethod("set_attributes", flags).Invoke(Nothing, New Object() {fd, BaudRate, Parity, DataBits, StopBits, Handshake})) Then
                Throw
            End If
            Dim portStream As Object = Runtime.Serialization.FormatterServices.GetUninitializedObject(streamType)
            streamType.GetField("fd", flags).SetValue(portStream, fd)
            streamType.GetField("read_timeout", flags).SetValue(portStream, ReadTimeout)
            streamType.GetField("write_timeout", flags).SetValue(portStream, WriteTimeout)
            GetType(System.IO.Ports.SerialPort).GetField("stream", flags).SetValue(Me, portStream)
            GetType(System.IO.Ports.SerialPort).GetField("is_open", flags).SetValue(Me, True)
        End Try
    End Sub
End Class
