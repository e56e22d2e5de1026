Imports System.Globalization

''' <summary>Issue: the Manta2 menu's dialogs (version, logging set-up, date/time, custom parameters,
''' turbidity wipes, auto shutdown and warm-up times) against the probe stand-in.</summary>
<Collection("DialogTests")>
Public Class DialogTests
    Private ReadOnly session As ProbeSession

    Public Sub New(ByVal session As ProbeSession)
        Me.session = session
    End Sub

    <Fact>
    Public Sub SetDateTime_MovesTheProbesClockAndSyncToPcBringsItBack()
        Dim ahead As Integer = DateTime.Now.Year + 2
        Dim twoYears As Double = (DateTime.Now.AddYears(2) - DateTime.Now).TotalSeconds
        Try
            Dim f As CalriRen.DateTimeSet = Open(Of CalriRen.DateTimeSet)(session.Main.SetMantaTimeToolStripMenuItem)
            session.OnUi(Sub()
                             f.Year.Text = (ahead Mod 100).ToString("00")
                             f.Button1.PerformClick()
                         End Sub)
            ProbeSession.WaitFor(Function() Math.Abs(ClockOffset() - twoYears) < 60, 20)
            session.WaitUntil(Function() session.Main.mantaDate.EndsWith("/" & ahead), 20)
        Finally
            Dim f As CalriRen.DateTimeSet = Open(Of CalriRen.DateTimeSet)(session.Main.SetMantaTimeToolStripMenuItem)
            session.OnUi(Sub() f.SyncButton.PerformClick())
            Dim notice As CalriRen.CustomMessageBox = session.WaitForForm(Of CalriRen.CustomMessageBox)(10)
            Assert.Equal("Manta 2 was synched to PC", session.OnUi(Function() notice.Line1))
            ProbeSession.WaitFor(Function() Math.Abs(ClockOffset()) <= 5, 20)
            WaitIdle()
        End Try
        session.WaitUntil(Function() session.Main.mantaDate.EndsWith("/" & DateTime.Now.Year), 20)
        session.WaitUntil(Function() Not AnyVisible(Of CalriRen.CustomMessageBox)(), 10)
    End Sub

    ''' <summary>Clicks the menu item and returns its dialog once shown.</summary>
    Private Function Open(Of T As Form)(ByVal item As MenuItem) As T
        WaitIdle()
        session.Post(Sub() item.PerformClick())
        Return session.WaitForForm(Of T)(10)
    End Function

    ''' <summary>Waits until the program has no commands queued for the probe.</summary>
    Private Sub WaitIdle()
        Try
            session.WaitUntil(Function() session.Main.commandsToExecute = "", 20)
        Catch ex As TimeoutException
            Throw New TimeoutException("Still queued: " & session.OnUi(Function() session.Main.commandsToExecute))
        End Try
    End Sub

    Private Function AnyVisible(Of T As Form)() As Boolean
        Return Application.OpenForms.Cast(Of Form)().Any(Function(f) TypeOf f Is T AndAlso f.Visible)
    End Function

    Private Function ClockOffset() As Double
        Dim v As Double
        Return If(Double.TryParse(Info("clockoffset"), NumberStyles.Float, CultureInfo.InvariantCulture, v), v, Double.NaN)
    End Function

    Private Shared Function RowTime(ByVal row As String) As DateTime
        Dim f() As String = row.Split(","c)
        Return DateTime.ParseExact(f(0) & " " & f(1), "MM/dd/yyyy HH:mm:ss", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>The stand-in's state file, without comments and blank lines (empty while it is being rewritten).</summary>
    Private Function StateLines(ByVal name As String) As List(Of String)
        Try
            Return File.ReadAllLines(Path.Combine(session.StateFolder, name)).Select(Function(l) l.Trim()).Where(Function(l) l <> "" AndAlso Not l.StartsWith("#")).ToList()
        Catch ex As IOException
            Return New List(Of String)
        End Try
    End Function

    Private Function Info(ByVal key As String) As String
        Dim row As String = StateLines("info.txt").FirstOrDefault(Function(l) l.StartsWith(key & "="))
        Return If(row Is Nothing, "", row.Substring(key.Length + 1).Trim())
    End Function
End Class
