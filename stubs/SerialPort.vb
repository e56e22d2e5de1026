' Stand-in for one behaviour of System.IO.Ports.SerialPort: Mono's SerialPort never raises
' DataReceived on Linux, and a pseudo-terminal has no modem lines for DTR. This class inherits the
' real port, raises DataReceived itself when bytes are waiting, and raises DTR only once the port
' is open, leaving it off where the port cannot take it.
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

    Public Shadows Sub Open()
        Dim raiseDtr As Boolean = DtrEnable
        DtrEnable = False
        MyBase.Open()
        Try
            DtrEnable = raiseDtr
        Catch ex As System.IO.IOException
        End Try
    End Sub
End Class
