''' <summary>
''' The program's settings, kept as "Name=Value" lines in \My Documents\settings.txt beside
''' comsettings.txt. A missing file or line keeps the default.
''' </summary>
Public Class MantaSettingsFile
    ''' <summary>
    ''' This path is absolute; SaveSettings creates the folder before writing.
    ''' </summary>
    Private Const SETTINGSFILE As String = "\My Documents\settings.txt"
    Public ScrollInterval As UShort = 2
    Public SnapshotFileLocation As String = ""
    Public exportFolderLocation As String = "\My Documents"
    ''' <summary>
    ''' Each of the three times defaults to midnight of the current day.
    ''' </summary>
    Public TimeUntilShutdown As DateTime = DateTime.Today
    Public DOWarmupTime As DateTime = DateTime.Today
    Public CircWarmupTime As DateTime = DateTime.Today

    Public Sub LoadSettings()
        Try
            If Not System.IO.File.Exists(SETTINGSFILE) Then
                Exit Sub
            End If
            For Each line As String In System.IO.File.ReadAllLines(SETTINGSFILE)
                ' Lines without "=" are skipped. The name is the text before the first "=" and the
                ' value everything after it, so a value may contain "=". Names match exactly and
                ' unknown names are ignored.
                If line.IndexOf("=") <> -1 Then
                    Dim value As String = line.Substring(line.IndexOf("=") + 1)
                    Select Case line.Substring(0, line.IndexOf("="))
                        Case "ScrollInterval"
                            ' A bad value throws, and the catch ends the load: earlier lines stay
                            ' applied and later ones keep their defaults. For example,
                            ' "ScrollInterval=-1" fails the UInt16 conversion.
                            ScrollInterval = Convert.ToUInt16(value)
                        Case "SnapshotFileLocation"
                            SnapshotFileLocation = value
                        Case "exportFolderLocation"
                            exportFolderLocation = value
                        Case "TimeUntilShutdown"
                            ' Parsing with the invariant culture reads back the "s" format from
                            ' SaveSettings under any regional setting.
                            TimeUntilShutdown = DateTime.Parse(value, Globalization.CultureInfo.InvariantCulture)
                        Case "DOWarmupTime"
                            DOWarmupTime = DateTime.Parse(value, Globalization.CultureInfo.InvariantCulture)
                        Case "CircWarmupTime"
                            CircWarmupTime = DateTime.Parse(value, Globalization.CultureInfo.InvariantCulture)
                    End Select
                End If
            Next
        Catch ex As Exception
            Main.HandleError("LoadSettings", ex, Main.LOGASEVENT)
        End Try
    End Sub

    Public Sub SaveSettings()
        Try
            ' CreateDirectory does nothing if the folder exists. WriteAllLines then replaces the
            ' whole file with all six settings.
            System.IO.Directory.CreateDirectory("\My Documents")
            ' The "s" format writes the sortable yyyy-MM-ddTHH:mm:ss pattern, which LoadSettings
            ' parses back.
            System.IO.File.WriteAllLines(SETTINGSFILE, New String() { _
                "ScrollInterval=" + ScrollInterval.ToString(), _
                "SnapshotFileLocation=" + SnapshotFileLocation, _
                "exportFolderLocation=" + exportFolderLocation, _
                "TimeUntilShutdown=" + TimeUntilShutdown.ToString("s"), _
                "DOWarmupTime=" + DOWarmupTime.ToString("s"), _
                "CircWarmupTime=" + CircWarmupTime.ToString("s")})
        Catch ex As Exception
            Main.HandleError("SaveSettings", ex, Main.LOGASEVENT)
        End Try
    End Sub
End Class
