''' <summary>GPS: PDA > Enable GPS / Show GPS Location... and GPS columns in snapshots, with the GPS stand-in's fix file.</summary>
<Collection("GpsTests")>
Public Class GpsTests
    ''' <summary>
    ''' Writing "45.5,-122.25" here makes the GPS labels show 45.500000 and -122.250000, with six
    ''' decimals. Deleting the file leaves them in the searching state.
    ''' </summary>
    Private Const FIXFILE As String = "/My Documents/gps.txt"
    ''' <summary>
    ''' The GpsTests collection fixture is shared by every test in this class, so the GPS menu state
    ''' lasts from one test to the next and each test switches GPS off again in Finally.
    ''' </summary>
    Private ReadOnly session As ProbeSession

    Public Sub New(ByVal session As ProbeSession)
        Me.session = session
    End Sub

    <Fact>
    Public Sub EnableGps_ShowsSearchingThenTheFixAndDisableCloses()
        ' Starts with no fix, so the form must show the searching text first. A fix file left over
        ' from an earlier test would skip that state.
        File.Delete(FIXFILE)
        Dim form As CalriRen.GPSForm = Nothing
        Try
            session.OnUi(Sub() session.Main.MenuItem3.PerformClick())
            Assert.Equal("Disable GPS", session.OnUi(Function() session.Main.MenuItem3.Text))
            ' Show GPS Location only becomes usable once GPS is on, so the test waits for it
            ' before clicking.
            session.WaitUntil(Function() session.Main.MenuItem4.Enabled, 10)

            ' Posted rather than run through OnUi: the click shows the GPS form modally, and OnUi
            ' would block until the 30-second timeout.
            session.Post(Sub() session.Main.MenuItem4.PerformClick())
            form = session.WaitForForm(Of CalriRen.GPSForm)(10)
            ' The searching text grows trailing dots. At least one dot must be present, and
            ' nothing but dots may follow "Searching", so "Searching..." passes and "Searching x"
            ' fails.
            session.WaitUntil(Function() {form.UTCTimeLabel, form.LatitudeLabel, form.LongitudeLabel}.All(Function(l) l.Text.StartsWith("Searching.") AndAlso l.Text.TrimEnd("."c) = "Searching"), 10)

            File.WriteAllText(FIXFILE, "45.5,-122.25")
            session.WaitUntil(Function() form.LatitudeLabel.Text = "45.500000" AndAlso form.LongitudeLabel.Text = "-122.250000", 10)
            ' The UTC label must begin with today's UTC short date and a space, with the time
            ' after it.
            Assert.StartsWith(DateTime.UtcNow.ToShortDateString() & " ", session.OnUi(Function() form.UTCTimeLabel.Text))
            session.OnUi(Sub() form.Button1.PerformClick())
            session.WaitUntil(Function() Not form.Visible, 10)

            session.OnUi(Sub() session.Main.MenuItem3.PerformClick())
            ' Text and Enabled are read together in one UI call. After the second click the item
            ' reads "Enable GPS" and Show GPS Location is disabled again.
            Assert.Equal({"Enable GPS", "False"}, session.OnUi(Function() {session.Main.MenuItem3.Text, session.Main.MenuItem4.Enabled.ToString()}))
        Finally
            ' Closes the form if an assertion failed while it was open, so a modal dialog does not
            ' hold up later tests in this session.
            If form IsNot Nothing AndAlso session.OnUi(Function() form.Visible) Then session.OnUi(Sub() form.Button1.PerformClick())
            DisableGps()
        End Try
    End Sub

    <Fact>
    Public Sub SnapshotWithGps_AddsUtcTimeLatAndLongColumns()
        Dim csv As String = Path.Combine(session.ExportFolder, "gps-" & Guid.NewGuid().ToString("N") & ".csv")
        ' The fix is written before GPS is enabled, so EnableGpsWithFix can wait for the latitude
        ' 45.500000.
        File.WriteAllText(FIXFILE, "45.5,-122.25")
        Try
            EnableGpsWithFix()
            session.OnUi(Sub() session.Main.savedSettings.SnapshotFileLocation = csv)
            session.OnUi(Sub() session.Main.TakeaSnapshot.PerformClick())
            ProbeSession.WaitFor(Function() File.Exists(csv) AndAlso File.ReadAllLines(csv).Length >= 2, 15)
            AssertGpsColumns(csv)
            ' Waits for the snapshot notice to close itself, so no visible CustomMessageBox is
            ' left for the next test to find.
            session.WaitUntil(Function() Not Application.OpenForms.OfType(Of CalriRen.CustomMessageBox)().Any(Function(f) f.Visible), 10)
        Finally
            ' An empty location makes a snapshot write nothing, which leaves later tests
            ' unaffected.
            session.OnUi(Sub() session.Main.savedSettings.SnapshotFileLocation = "")
            DisableGps()
        End Try
    End Sub

    <Fact>
    Public Sub AutomaticSnapshotWithGps_AddsUtcTimeLatAndLongColumns()
        Dim csv As String = Path.Combine(session.ExportFolder, "gpsauto-" & Guid.NewGuid().ToString("N") & ".csv")
        File.WriteAllText(FIXFILE, "45.5,-122.25")
        Try
            EnableGpsWithFix()
            session.OnUi(Sub() session.Main.savedSettings.SnapshotFileLocation = csv)
            session.SetCapture(True)
            ProbeSession.WaitFor(Function() File.Exists(csv) AndAlso File.ReadAllLines(csv).Length >= 2, 15)
            ' Capture is turned off before the file is checked, so no more lines are appended
            ' while it is read.
            session.SetCapture(False)
            AssertGpsColumns(csv)
        Finally
            ' Capture is still on here only if the test failed before turning it off.
            If session.OnUi(Function() session.Main.captureIsOn) Then session.SetCapture(False)
            session.OnUi(Sub() session.Main.savedSettings.SnapshotFileLocation = "")
            DisableGps()
        End Try
    End Sub

    ''' <summary>The header ends with the GPS columns; the first row has an empty annotation and the fix.</summary>
    Private Sub AssertGpsColumns(ByVal csv As String)
        Dim lines() As String = File.ReadAllLines(csv)
        Assert.EndsWith(",Annotation,UTC Time,Lat,Long", lines(0))
        Dim row() As String = lines(1).Split(","c)
        Dim n As Integer = row.Length
        ' The row is split on commas and must have as many fields as the header. With the header
        ' ending in Annotation,UTC Time,Lat,Long, the last four fields are "", the time, 45.500000
        ' and -122.250000.
        Assert.Equal(lines(0).Split(","c).Length, n)
        Assert.StartsWith(DateTime.UtcNow.ToShortDateString() & " ", row(n - 3))
        Assert.Equal({"", "45.500000", "-122.250000"}, {row(n - 4), row(n - 2), row(n - 1)})
    End Sub

    ''' <summary>PDA > Enable GPS, then waits until a data line has put the fix into the GPS labels.</summary>
    Private Sub EnableGpsWithFix()
        session.OnUi(Sub() session.Main.MenuItem3.PerformClick())
        ' The default GPSForm instance is read inside WaitUntil, so it is the UI thread's own
        ' instance, the one the program fills in.
        session.WaitUntil(Function() CalriRen.My.MyProject.Forms.GPSForm.LatitudeLabel.Text = "45.500000", 10)
    End Sub

    Private Sub DisableGps()
        ' The menu item toggles, so it is clicked only while it reads "Disable GPS". Clicking it
        ' while GPS is off would switch GPS on.
        If session.OnUi(Function() session.Main.MenuItem3.Text) = "Disable GPS" Then session.OnUi(Sub() session.Main.MenuItem3.PerformClick())
        File.Delete(FIXFILE)
    End Sub
End Class
