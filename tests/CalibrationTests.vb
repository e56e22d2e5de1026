''' <summary>Calibration: Manta2 > Calibrate > "NAME ..." and the CalibrateSubForm against the probe stand-in.</summary>
<Collection("CalibrationTests")>
Public Class CalibrationTests
    ''' <summary>
    ''' xUnit hands every test here the same session, so the state folder, CAL.LOG and the probe's
    ''' logging carry over from test to test; for that reason the tests count rows before acting and
    ''' turn logging back off.
    ''' </summary>
    Private ReadOnly session As ProbeSession

    Public Sub New(ByVal session As ProbeSession)
        Me.session = session
    End Sub

    <Fact>
    Public Sub Calibrate_StandardIsRecordedAndScrollingResumes()
        ' The expected entries are the params.txt lines whose fourth field is C, in file order,
        ' named the way CalibrateItem names them.
        Dim calibratable As String() = File.ReadAllLines(Path.Combine(session.StateFolder, "params.txt")) _
            .Where(Function(l) Not l.StartsWith("#") AndAlso l.Split(","c).Length > 3 AndAlso l.Split(","c)(3) = "C") _
            .Select(Function(l) l.Split(","c)(0).Replace("_", " ") & " ...").ToArray()
        ' The first two menu items are not parameters and are skipped; the remaining items must
        ' match the list exactly and in the same order.
        Assert.Equal(calibratable, session.OnUi(Function() session.Main.CalibrateToolStripMenuItem.MenuItems.Cast(Of MenuItem)().Skip(2).Select(Function(m) m.Text).ToArray()))
        Dim rows As Integer = CalLogRows()
        Dim form As CalriRen.CalibrateSubForm = OpenCalibration("Depth_meters")
        Try
            Assert.Contains("Calibrating Depth_meters", session.OnUi(Function() form.TextBox1.Text))
            Dim firstReading As String = ""
            session.WaitUntil(Function()
                                  firstReading = form.ValueLabel.Text
                                  Return IsNumeric(firstReading)
                              End Function, 10)
            session.WaitUntil(Function() IsNumeric(form.ValueLabel.Text) AndAlso form.ValueLabel.Text <> firstReading, 20)

            Dim standard As String = session.OnUi(Function() form.ButtonPanel.Controls(0).Text)
            session.OnUi(Sub() CType(form.ButtonPanel.Controls(0), Button).PerformClick())
            WaitForNotice("Calibration Successful.")
            ProbeSession.WaitFor(Function() CalLogRows() = rows + 1, 10)
            Dim record() As String = File.ReadAllLines(CalLog()).Last().Split(","c)
            Assert.Equal({"Depth_meters", standard}, record.Skip(2).Take(2).ToArray())

            Dim before As String = TableText()
            session.OnUi(Sub() form.Button1.PerformClick())
            session.WaitUntil(Function() Not form.Visible, 10)
            session.WaitUntil(Function() ReadTable() <> before, 20)
        Finally
            CloseLeftovers(form)
        End Try
    End Sub

    <Fact>
    Public Sub CalibrateExit_ShowsExitedAndRecordsNothing()
        Dim rows As Integer = CalLogRows()
        Dim form As CalriRen.CalibrateSubForm = OpenCalibration("pH_units")
        Try
            Dim before As String = TableText()
            Dim exitButton As Button = session.OnUi(Function() CType(form.ButtonPanel.Controls(form.ButtonPanel.Controls.Count - 1), Button))
            Assert.Equal("Exit", session.OnUi(Function() exitButton.Text))
            session.OnUi(Sub() exitButton.PerformClick())
            WaitForNotice("Calibration Exited.")
            session.WaitUntil(Function() Not form.Visible AndAlso ReadTable() <> before, 20)
            Assert.Equal(rows, CalLogRows())
        Finally
            CloseLeftovers(form)
        End Try
    End Sub

    <Fact>
    Public Sub CalibrateWhileLogging_AsksFirstAndTurnsLoggingOff()
        Dim info As String = Path.Combine(session.StateFolder, "info.txt")
        Dim form As CalriRen.CalibrateSubForm = Nothing
        Try
            session.OnUi(Sub() session.Main.Logging.PerformClick())
            session.WaitUntil(Function() session.Main.Logging.Text = "Log ON", 10)
            ProbeSession.WaitFor(Function() File.ReadAllLines(info).Contains("logging=on") AndAlso File.ReadAllLines(info).Contains("scrolling=on"), 20)
            Dim before As String = TableText()
            session.WaitUntil(Function() ReadTable() <> before, 20)

            ' The click is posted so that the test can go on to answer the question box the click
            ' raises.
            session.Post(Sub() CalibrateItem("pH_units").PerformClick())
            Assert.Equal("Calibrating a sensor will turn logging off.  Continue?", session.AnswerMessageBox("Yes", 10))
            form = session.WaitForForm(Of CalriRen.CalibrateSubForm)(10)
            session.WaitUntil(Function() form.ButtonPanel.Controls.Count > 0, 10)
            Assert.Equal("Log OFF", session.OnUi(Function() session.Main.Logging.Text))
            session.OnUi(Sub() CType(form.ButtonPanel.Controls(form.ButtonPanel.Controls.Count - 1), Button).PerformClick())
            before = TableText()
            session.WaitUntil(Function() Not form.Visible AndAlso ReadTable() <> before, 20)
            Assert.Equal("Log OFF", session.OnUi(Function() session.Main.Logging.Text))
            Assert.Contains("logging=off", File.ReadAllLines(info))
        Finally
            ' Logging is turned back off so that later tests in the shared session start with it
            ' off.
            CloseLeftovers(form)
            If session.OnUi(Function() session.Main.Logging.Text) = "Log ON" Then
                session.OnUi(Sub() session.Main.Logging.PerformClick())
                ProbeSession.WaitFor(Function() File.ReadAllLines(info).Contains("logging=off"), 20)
            End If
        End Try
    End Sub

    ''' <summary>Clicks Manta2 > Calibrate > "NAME ..." and returns the form once its choice buttons are shown.</summary>
    Private Function OpenCalibration(ByVal name As String) As CalriRen.CalibrateSubForm
        session.Post(Sub() CalibrateItem(name).PerformClick())
        Dim form As CalriRen.CalibrateSubForm = session.WaitForForm(Of CalriRen.CalibrateSubForm)(10)
        ' More than one button means at least one standard is shown besides Exit.
        session.WaitUntil(Function() form.ButtonPanel.Controls.Count > 1, 10)
        Return form
    End Function

    ''' <summary>The menu shows the probe's name with spaces for "_".</summary>
    Private Function CalibrateItem(ByVal name As String) As MenuItem
        ' First throws if no item matches, which fails the calling test at once.
        Return session.Main.CalibrateToolStripMenuItem.MenuItems.Cast(Of MenuItem)().First(Function(m) m.Text = name.Replace("_", " ") & " ...")
    End Function

    Private Sub WaitForNotice(ByVal text As String)
        session.WaitUntil(Function() Application.OpenForms.OfType(Of CalriRen.CustomMessageBox)().Any(Function(f) f.Visible AndAlso f.Line1 = text), 10)
    End Sub

    Private Function TableText() As String
        Return session.OnUi(Function() ReadTable())
    End Function

    ''' <summary>Every reading and average in the readings table, to see data lines arrive; on the UI thread only.</summary>
    Private Function ReadTable() As String
        Return String.Join("|", session.Main.ListView1.Items.Cast(Of ListViewItem)().SelectMany(Function(i) i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text)))
    End Function

    Private Function CalLog() As String
        Return Path.Combine(session.StateFolder, "files", "CAL.LOG")
    End Function

    Private Function CalLogRows() As Integer
        Return File.ReadAllLines(CalLog()).Count(Function(l) l.Trim() <> "")
    End Function

    Private Sub CloseLeftovers(ByVal form As CalriRen.CalibrateSubForm)
        If form IsNot Nothing AndAlso session.OnUi(Function() form.Visible) Then
            session.OnUi(Sub() form.Button2.PerformClick())
        End If
        ' Waiting until no notice is visible keeps a leftover box out of the next test's checks.
        session.WaitUntil(Function() Not Application.OpenForms.OfType(Of CalriRen.CustomMessageBox)().Any(Function(f) f.Visible), 10)
    End Sub
End Class
