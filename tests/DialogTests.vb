Imports System.Globalization

''' <summary>The Manta2 menu's dialogs (version, logging set-up, date/time, custom parameters,
''' turbidity wipes, auto shutdown and warm-up times) against the probe stand-in.</summary>
<Collection("DialogTests")>
Public Class DialogTests
    Private ReadOnly session As ProbeSession

    Public Sub New(ByVal session As ProbeSession)
        Me.session = session
    End Sub

    <Fact>
    Public Sub Version_ShowsTheProbesVersionAndSerialNumber()
        Dim f As CalriRen.VersionForm = Open(Of CalriRen.VersionForm)(session.Main.Manta2VersionToolStripMenuItem)
        ' Both labels are read before the dialog is closed, and compared afterwards.
        Dim shown() As String = session.OnUi(Function() New String() {f.VersionLabel.Text, f.SerialNumberLabel.Text})
        session.OnUi(Sub() f.Button1.PerformClick())
        Assert.Equal({session.ProbeInfo("version"), session.ProbeInfo("serial")}, shown)
    End Sub

    <Fact>
    Public Sub LoggingSetUp_ChangesTheProbesLogAndLoggingAppendsRowsAtThatInterval()
        ' The probe's current log file and interval are saved so the Finally block can set them
        ' back.
        Dim oldFile As String = session.ProbeInfo("logfile"), oldInterval As String = session.ProbeInfo("loginterval")
        Dim logPath As String = Path.Combine(session.StateFolder, "files", "DLGLOG")
        Try
            ' Setting up logging alone must leave logging off, on both the probe and the menu.
            SetUpLogging("DLGLOG", "2")
            Assert.Equal("off", session.ProbeInfo("logging"))
            Assert.Equal("Log OFF", session.OnUi(Function() session.Main.Logging.Text))

            session.OnUi(Sub() session.Main.Logging.PerformClick())
            ProbeSession.WaitFor(Function() session.ProbeInfo("logging") = "on", 15)
            WaitIdle()
            Assert.Equal("Log ON", session.OnUi(Function() session.Main.Logging.Text))
            ' At least four lines are needed: a header and three data rows.
            ProbeSession.WaitFor(Function() File.Exists(logPath) AndAlso File.ReadAllLines(logPath).Length >= 4, 20)
            Dim rows() As String = File.ReadAllLines(logPath)
            Assert.StartsWith("DATE,TIME,", rows(0))
            ' The interval is "2", so rows 3 and 4 of the file must be two to three seconds apart.
            ' The first data row is left out of the comparison.
            Assert.InRange((RowTime(rows(3)) - RowTime(rows(2))).TotalSeconds, 2, 3)
        Finally
            ' Logging is only switched off if the probe still reports it on, because the menu item
            ' toggles it.
            If session.ProbeInfo("logging") = "on" Then
                session.OnUi(Sub() session.Main.Logging.PerformClick())
                ProbeSession.WaitFor(Function() session.ProbeInfo("logging") = "off", 15)
                WaitIdle()
            End If
            SetUpLogging(oldFile, oldInterval)
            ' The test log is deleted after the old settings are restored.
            File.Delete(logPath)
        End Try
        Assert.Equal("Log OFF", session.OnUi(Function() session.Main.Logging.Text))
    End Sub

    <Fact>
    Public Sub SetDateTime_MovesTheProbesClockAndSyncToPcBringsItBack()
        ' twoYears is the real number of seconds in the next two years. That is 63,072,000 when no
        ' leap day falls in between, and one day more when one does.
        Dim ahead As Integer = DateTime.Now.Year + 2
        Dim twoYears As Double = (DateTime.Now.AddYears(2) - DateTime.Now).TotalSeconds
        Try
            Dim f As CalriRen.DateTimeSet = Open(Of CalriRen.DateTimeSet)(session.Main.SetMantaTimeToolStripMenuItem)
            session.OnUi(Sub()
                             ' The Year box takes two digits. A year whose last two digits are 7
                             ' is entered as "07".
                             f.Year.Text = (ahead Mod 100).ToString("00")
                             f.Button1.PerformClick()
                         End Sub)
            ' The probe's clock offset only has to be within a minute of two years.
            ProbeSession.WaitFor(Function() Math.Abs(ClockOffset() - twoYears) < 60, 20)
            session.WaitUntil(Function() session.Main.mantaDate.EndsWith("/" & ahead), 20)
        Finally
            ' The clock is synced back even if the move failed, so later tests see the PC's time.
            Dim f As CalriRen.DateTimeSet = Open(Of CalriRen.DateTimeSet)(session.Main.SetMantaTimeToolStripMenuItem)
            session.OnUi(Sub() f.SyncButton.PerformClick())
            Dim notice As CalriRen.CustomMessageBox = session.WaitForForm(Of CalriRen.CustomMessageBox)(10)
            Assert.Equal("Manta 2 was synched to PC", session.OnUi(Function() notice.Line1))
            ' After the sync, the offset must be at most 5 seconds.
            ProbeSession.WaitFor(Function() Math.Abs(ClockOffset()) <= 5, 20)
            WaitIdle()
        End Try
        session.WaitUntil(Function() session.Main.mantaDate.EndsWith("/" & DateTime.Now.Year), 20)
        ' The test also waits for the sync notice to close, so no message box is left for the next
        ' test.
        session.WaitUntil(Function() Not AnyVisible(Of CalriRen.CustomMessageBox)(), 10)
    End Sub

    <Fact>
    Public Sub AddCustomParam_CreatesItAndRefusesItWithoutAnEquation()
        Try
            Assert.StartsWith("Parameter created", AddCustomParam("DlgParam", "Temp_deg_C*2"))
            Assert.Contains("DlgParam,Temp_deg_C*2", StateLines("custom.txt"))

            ' An empty equation must be refused, and the earlier entry must stay the only one for
            ' the name.
            Assert.StartsWith("Parameter not created", AddCustomParam("DlgParam", ""))
            Assert.Equal(1, StateLines("custom.txt").Where(Function(l) l.StartsWith("DlgParam,")).Count())
        Finally
            ' The parameter is deleted only if it is still in the file, so DelCustomParam does not
            ' meet its refusal message here.
            If StateLines("custom.txt").Any(Function(l) l.StartsWith("DlgParam,")) Then DelCustomParam("DlgParam")
        End Try
    End Sub

    <Fact>
    Public Sub DelCustomParam_DeletesItOnceThenRefuses()
        ' The parameter is written straight into the state file, not created through the dialog.
        File.AppendAllText(Path.Combine(session.StateFolder, "custom.txt"), "DlgGone,pH_units+1" & vbLf)
        Assert.Equal("Parameter deleted.", DelCustomParam("DlgGone"))
        Assert.DoesNotContain(StateLines("custom.txt"), Function(l) l.StartsWith("DlgGone,"))
        ' A second delete of the same name must be refused.
        Assert.StartsWith("Parameter not deleted.", DelCustomParam("DlgGone"))
    End Sub

    <Fact>
    Public Sub TurbidityWipes_HighlightsTheChosenNumberAndSetsItOnTheProbe()
        Dim oldWipes As String = session.ProbeInfo("wipes")
        Dim f As CalriRen.TurbidityWipes = Open(Of CalriRen.TurbidityWipes)(session.Main.TurbidityWipesToolStripMenuItem)
        ' The colours are read right after the clicks, before Button9 closes the dialog.
        Dim colors() As Drawing.Color = session.OnUi(Function()
                                                        f.Button3.PerformClick()
                                                        f.WipeOneCycleNowButton.PerformClick()
                                                        Return New Drawing.Color() {f.Button3.BackColor, f.Button2.BackColor}
                                                    End Function)
        session.OnUi(Sub() f.Button9.PerformClick())
        Try
            ' The chosen Button3 is highlighted dark grey, and Button2 goes back to transparent.
            Assert.Equal({Drawing.Color.DarkGray, Drawing.Color.Transparent}, colors)
            ProbeSession.WaitFor(Function() session.ProbeInfo("wipes") = "3", 15)
            WaitIdle()
        Finally
            f = Open(Of CalriRen.TurbidityWipes)(session.Main.TurbidityWipesToolStripMenuItem)
            session.OnUi(Sub()
                             ' The old setting is restored through the button whose name ends with
                             ' that number: a saved "4" clicks Button4.
                             CType(f.Controls("Button" & oldWipes), Button).PerformClick()
                             f.Button9.PerformClick()
                         End Sub)
            ProbeSession.WaitFor(Function() session.ProbeInfo("wipes") = oldWipes, 15)
            WaitIdle()
        End Try
    End Sub

    <Fact>
    Public Sub AutoShutdownTime_SendsTheMinutesToTheProbeAndKeepsTheTime()
        Dim old As DateTime = session.OnUi(Function() session.Main.savedSettings.TimeUntilShutdown)
        Dim oldMinutes As String = session.ProbeInfo("autooff")
        Try
            ' An empty result means the dialog showed no message box on opening.
            Assert.Equal("", ChooseTime(session.Main.AutoShutDownTimeToolStripMenuItem, DateTime.Today.AddMinutes(25)))
            ProbeSession.WaitFor(Function() session.ProbeInfo("autooff") = "25", 15)
            Assert.Equal(DateTime.Today.AddMinutes(25), session.OnUi(Function() session.Main.savedSettings.TimeUntilShutdown))
        Finally
            ' The old minutes are turned back into a time of day for the dialog. For example, "30"
            ' becomes 00:30.
            ChooseTime(session.Main.AutoShutDownTimeToolStripMenuItem, DateTime.Today.AddMinutes(CDbl(oldMinutes)))
            ProbeSession.WaitFor(Function() session.ProbeInfo("autooff") = oldMinutes, 15)
            ' The in-memory setting is put back directly, because the dialog only sets the minutes
            ' on the probe.
            session.OnUi(Sub() session.Main.savedSettings.TimeUntilShutdown = old)
        End Try
    End Sub

    <Fact>
    Public Sub WarmupTimes_AreKeptInTheSettingsAndSaved()
        Dim settings As CalriRen.MantaSettingsFile = session.Main.savedSettings
        Dim oldDo As DateTime = session.OnUi(Function() settings.DOWarmupTime)
        Dim oldCirc As DateTime = session.OnUi(Function() settings.CircWarmupTime)
        Dim doTime As DateTime = DateTime.Today.Add(New TimeSpan(0, 3, 30))
        Dim circTime As DateTime = DateTime.Today.Add(New TimeSpan(0, 1, 15))
        Try
            Assert.Equal("", ChooseTime(session.Main.DOWarmupTimeToolStripMenuItem, doTime))
            Assert.Equal("", ChooseTime(session.Main.CircWarmupTimeToolStripMenuItem, circTime))
            ' Both choices must be held in memory before anything is saved.
            Assert.Equal({doTime, circTime}, session.OnUi(Function() New DateTime() {settings.DOWarmupTime, settings.CircWarmupTime}))
            session.OnUi(Sub() settings.SaveSettings())
            Dim saved() As String = File.ReadAllLines("/My Documents/settings.txt")
            ' Saved times use the sortable "s" format. For example, the DO time is written as
            ' today's date followed by T00:03:30.
            Assert.Contains("DOWarmupTime=" & doTime.ToString("s"), saved)
            Assert.Contains("CircWarmupTime=" & circTime.ToString("s"), saved)
        Finally
            session.OnUi(Sub()
                             settings.DOWarmupTime = oldDo
                             settings.CircWarmupTime = oldCirc
                             ' The old times are saved again, so the settings file matches what it
                             ' held before the test.
                             settings.SaveSettings()
                         End Sub)
        End Try
    End Sub

    ''' <summary>Clicks the menu item and returns its dialog once shown.</summary>
    Private Function Open(Of T As Form)(ByVal item As MenuItem) As T
        ' The click waits for an empty command queue, so it is not made while the program is still
        ' busy with the probe.
        WaitIdle()
        session.Post(Sub() item.PerformClick())
        Return session.WaitForForm(Of T)(10)
    End Function

    ''' <summary>Waits until the program has no commands queued for the probe.</summary>
    Private Sub WaitIdle()
        Try
            session.WaitUntil(Function() session.Main.commandsToExecute = "", 20)
        Catch ex As TimeoutException
            ' The timeout is rethrown with whatever is still queued, which shows which command is
            ' still pending.
            Throw New TimeoutException("Still queued: " & session.OnUi(Function() session.Main.commandsToExecute))
        End Try
    End Sub

    Private Function AnyVisible(Of T As Form)() As Boolean
        ' Only visible forms of type T count, so a hidden form still held in OpenForms does not.
        Return Application.OpenForms.Cast(Of Form)().Any(Function(f) TypeOf f Is T AndAlso f.Visible)
    End Function

    Private Sub SetUpLogging(ByVal name As String, ByVal interval As String)
        Dim f As CalriRen.LoggingSetup = Open(Of CalriRen.LoggingSetup)(session.Main.LoggingIntervalToolStripMenuItem)
        session.OnUi(Sub()
                         f.LogFileTextBox.Text = name
                         f.IntervalTextBox.Text = interval
                         f.Button1.PerformClick()
                     End Sub)
        ' Both values must reach the probe before the queue is waited on.
        ProbeSession.WaitFor(Function() session.ProbeInfo("logfile") = name AndAlso session.ProbeInfo("loginterval") = interval, 15)
        WaitIdle()
    End Sub

    ''' <summary>Creates a custom parameter through its dialog and returns the message shown.</summary>
    Private Function AddCustomParam(ByVal name As String, ByVal equation As String) As String
        Dim f As CalriRen.CustomParameter = Open(Of CalriRen.CustomParameter)(session.Main.MenuItem6)
        session.OnUi(Sub()
                         f.NameTextBox.Text = name
                         f.EquationTextBox.Text = equation
                         f.Button1.PerformClick()
                     End Sub)
        ' The message box is answered OK, and its text is what the caller checks.
        Dim message As String = session.AnswerMessageBox("OK", 15)
        WaitIdle()
        Return message
    End Function

    ''' <summary>Deletes a custom parameter through its dialog and returns the message shown.</summary>
    Private Function DelCustomParam(ByVal name As String) As String
        Dim f As CalriRen.DelCustomParameter = Open(Of CalriRen.DelCustomParameter)(session.Main.MenuItem7)
        session.OnUi(Sub()
                         f.NameTextBox.Text = name
                         f.Button1.PerformClick()
                     End Sub)
        Dim message As String = session.AnswerMessageBox("OK", 15)
        WaitIdle()
        Return message
    End Function

    ''' <summary>Sets the time in the TimeSet dialog the menu item opens and answers OK; returns the
    ''' text of any message box the dialog showed on opening.</summary>
    Private Function ChooseTime(ByVal item As MenuItem, ByVal value As DateTime) As String
        Dim f As CalriRen.TimeSet = Open(Of CalriRen.TimeSet)(item)
        Dim shown As String = ""
        Try
            ' A message box is waited for for only one second. On timeout the exception is dropped
            ' and the result stays empty.
            shown = session.AnswerMessageBox("OK", 1)
        Catch ex As TimeoutException
        End Try
        session.OnUi(Sub()
                         f.DateTimePicker1.Value = value
                         f.Button1.PerformClick()
                     End Sub)
        ' The dialog must be both hidden and without a handle, so the next Open does not find this
        ' instance.
        session.WaitUntil(Function() Not f.Visible AndAlso Not f.IsHandleCreated, 10)
        Return shown
    End Function

    Private Function ClockOffset() As Double
        Dim v As Double
        ' If the value cannot be parsed, NaN is returned. Any comparison with NaN is false, so
        ' waits built on it keep waiting instead of passing.
        Return If(Double.TryParse(session.ProbeInfo("clockoffset"), NumberStyles.Float, CultureInfo.InvariantCulture, v), v, Double.NaN)
    End Function

    Private Shared Function RowTime(ByVal row As String) As DateTime
        Dim f() As String = row.Split(","c)
        ' The first two fields are joined by a space and must match MM/dd/yyyy HH:mm:ss exactly,
        ' in the invariant culture.
        Return DateTime.ParseExact(f(0) & " " & f(1), "MM/dd/yyyy HH:mm:ss", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>The stand-in's state file, without comments and blank lines (empty while it is being rewritten).</summary>
    Private Function StateLines(ByVal name As String) As List(Of String)
        Try
            ' Lines are trimmed before the blank and "#" checks, so an indented comment is also
            ' dropped.
            Return File.ReadAllLines(Path.Combine(session.StateFolder, name)).Select(Function(l) l.Trim()).Where(Function(l) l <> "" AndAlso Not l.StartsWith("#")).ToList()
        Catch ex As IOException
            ' A file that cannot be read, for example while it is being written, gives an empty
            ' list rather than an error.
            Return New List(Of String)
        End Try
    End Function
End Class
