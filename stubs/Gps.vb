' Stand-in for the pocket PC's GPS library (Microsoft.WindowsMobile.Samples.Location), which wraps a
' GPS receiver that this machine lacks. The fix is read from \My Documents\gps.txt, one line
' "latitude,longitude": no file means the receiver is still searching, a readable line is a valid fix
' at the current UTC time.
Namespace Global.Microsoft.WindowsMobile.Samples.Location

    Public Enum GpsServiceState
        Off
        [On]
        StartingUp
    End Enum

    Public Class GpsDeviceState
        Public DeviceState As GpsServiceState
    End Class

    Public Class GpsPosition
        Public TimeValid As Boolean
        Public Time As DateTime
        Public Latitude As Double
        Public Longitude As Double
    End Class

    Public Class Gps
        Private Const FIXFILE As String = "\My Documents\gps.txt"
        Private isOpen As Boolean

        Public Sub Open()
            isOpen = True
        End Sub

        Public Sub Close()
            isOpen = False
        End Sub

        Public ReadOnly Property Opened() As Boolean
            Get
                Return isOpen
            End Get
        End Property

        Public Function GetDeviceState() As GpsDeviceState
            Dim state As New GpsDeviceState
            If isOpen Then
                state.DeviceState = GpsServiceState.On
            Else
                state.DeviceState = GpsServiceState.Off
            End If
            Return state
        End Function

        ''' <summary>
        ''' Nothing while closed; a position without a valid time while there is no readable fix.
        ''' </summary>
        Public Function GetPosition() As GpsPosition
            If Not isOpen Then
                Return Nothing
            End If
            Dim position As New GpsPosition
            Try
                If System.IO.File.Exists(FIXFILE) Then
                    Dim fields() As String = System.IO.File.ReadAllText(FIXFILE).Trim().Split(","c)
                    position.Latitude = Double.Parse(fields(0), Globalization.CultureInfo.InvariantCulture)
                    position.Longitude = Double.Parse(fields(1), Globalization.CultureInfo.InvariantCulture)
                    position.Time = DateTime.UtcNow
                    position.TimeValid = True
                End If
            Catch ex As Exception
                position.TimeValid = False
            End Try
            Return position
        End Function
    End Class
End Namespace
