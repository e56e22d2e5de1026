''' <summary>Build, start and connect: the program's own Main form against the probe stand-in.</summary>
<Collection("ConnectTests")>
Public Class ConnectTests
    Private ReadOnly session As ProbeSession

    Public Sub New(ByVal session As ProbeSession)
        Me.session = session
    End Sub

    <Fact>
    Public Sub Connect_ShowsARowPerScrolledParameterWithTheProbesReadings()
        ' Scrolled() gives the names of the parameters the probe scrolls. Each name is matched to
        ' a line of readings.txt in the state folder that starts with the name and a comma; the
        ' number after that comma is the stored reading.
        Dim names() As String = session.Scrolled()
        Dim readings() As String = File.ReadAllLines(Path.Combine(session.StateFolder, "readings.txt"))
        ' The list holds one header row plus one row per scrolled parameter. With three scrolled
        ' names, the test waits for four items.
        session.WaitUntil(Function() session.Main.ListView1.Items.Count = names.Length + 1, 30)
        session.OnUi(Sub()
                         Assert.Equal("Parameter", session.Main.ListView1.Items(0).Text)
                         For i As Integer = 0 To names.Length - 1
                             Dim row As ListViewItem = session.Main.ListView1.Items(i + 1)
                             ' A parameter with no line in readings.txt makes Array.Find return
                             ' Nothing, so the Split fails and the test fails there rather than at
                             ' an assertion.
                             Dim stored As Double = Val(Array.Find(readings, Function(r) r.StartsWith(names(i) & ",")).Split(","c)(1))
                             ' The row text is the parameter name with underscores turned into
                             ' spaces and a colon added. For example, Temp_deg_C is shown as "Temp
                             ' deg C:".
                             Assert.Equal(names(i).Replace("_", " ") & ":", row.Text)
                             ' The shown value may differ from the stored reading by up to 20
                             ' percent either way. A stored 10 accepts anything from 8 to 12.
                             Assert.InRange(Val(row.SubItems(1).Text), stored * 0.8, stored * 1.2)
                             ' The third column holds the average. Only its being numeric is
                             ' checked here; the next test checks its value.
                             Assert.True(IsNumeric(row.SubItems(2).Text))
                         Next
                     End Sub)
        ' The status label must begin with "SS: " once the table is filled.
        Assert.StartsWith("SS: ", session.OnUi(Function() session.Main.ToolStripStatusLabel1.Text))
        ' Parameter, Value and Average all fit in the list, which shows no horizontal scroll bar.
        Assert.InRange(session.OnUi(Function() session.Main.ListView1.Columns.Cast(Of ColumnHeader)().Sum(Function(c) c.Width)), 1, session.OnUi(Function() session.Main.ListView1.ClientSize.Width))
    End Sub

    <Fact>
    Public Sub Average_IsTheMeanOfTheNewestElevenReadingsAcrossTheRingsWrap()
        ' Once the ring has wrapped, the older readings come from its top.
        session.WaitUntil(Function() CalriRen.My.MyProject.Forms.Graphs.graphArrayFull And CalriRen.My.MyProject.Forms.Graphs.currentStart > 0 And CalriRen.My.MyProject.Forms.Graphs.currentStart < 6, 200)
        session.OnUi(Sub()
                         Dim graphs As CalriRen.Graphs = CalriRen.My.MyProject.Forms.Graphs
                         Dim sum As Decimal = 0
                         ' The eleven slots just before currentStart are summed, newest first.
                         For n As Integer = 1 To 11
                             Dim slot As Integer = graphs.currentStart - n
                             ' The ring has NUMOFPOINTS + 1 slots, numbered 0 to NUMOFPOINTS, so a
                             ' negative slot is moved up by that count. With currentStart 3 and n
                             ' = 4, slot -1 becomes NUMOFPOINTS, the top slot.
                             If slot < 0 Then slot += graphs.GraphArray(0).NUMOFPOINTS + 1
                             sum += graphs.GraphArray(0).dataSet(slot)
                         Next
                         Dim shown As String = session.Main.ListView1.Items(1).SubItems(2).Text
                         ' xUnit's StartsWith takes the expected prefix first. The full Decimal
                         ' mean must therefore begin with the shown text, so a shown "7.12" passes
                         ' against a mean of 7.1234…
                         Assert.StartsWith(shown, (sum / 11).ToString())
                     End Sub)
    End Sub

    <Fact>
    Public Sub NoProbe_TriesCom1WithoutComSettingsOrItsOneUnendedLineAndShowsTheGuidance()
        ' The settings file's text is kept so the Finally block can put it back after each port is
        ' tried.
        Dim settings As String = File.ReadAllText("/My Documents/comsettings.txt")
        ' COM1 is tried without a settings file. The second port is a path under the run folder,
        ' written as the file's only content with no line ending, since WriteAllText adds none.
        For Each port As String In New String() {"COM1", session.RunFolder & "/COM9"}
            If port = "COM1" Then File.Delete("/My Documents/comsettings.txt") Else File.WriteAllText("/My Documents/comsettings.txt", port)
            ' A second Main form is built so the form under the session keeps its own port and
            ' timers.
            Dim second As CalriRen.Main = Nothing
            Try
                session.OnUi(Sub()
                                 second = New CalriRen.Main
                                 second.Show()
                             End Sub)
                ' The Notify form's becoming visible is the sign that opening the port failed.
                session.WaitUntil(Function() CalriRen.My.MyProject.Forms.Notify.Visible, 15)
                session.OnUi(Sub()
                                 Assert.StartsWith("Cannot open " & port & ".", CalriRen.My.MyProject.Forms.Notify.Label1.Text)
                                 Assert.Contains(port, second.ToolStripStatusLabel1.Text)
                                 Assert.False(second.mantaPort.IsOpen)
                             End Sub)
            Finally
                session.OnUi(Sub()
                                 ' The four timers are reached through their underscore-prefixed
                                 ' private fields and switched off before the form closes, so none
                                 ' keeps firing on it after this test.
                                 For Each timerName As String In New String() {"initTimeoutTimer", "keepAliveTimer", "comTimeoutTimer", "mainTimer"}
                                     CType(GetType(CalriRen.Main).GetField("_" & timerName, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(second), Timer).Enabled = False
                                 Next
                                 second.Close()
                                 ' Clicking Notify's Button1 dismisses the guidance before the
                                 ' next port is tried.
                                 CalriRen.My.MyProject.Forms.Notify.Button1.PerformClick()
                             End Sub)
                ' The settings are restored for each port, even when an assertion above failed.
                File.WriteAllText("/My Documents/comsettings.txt", settings)
            End Try
        Next
    End Sub

    <Fact>
    Public Sub NoProbe_ReadingsTurnToStarsAndComeBackWhenTheProbeRestarts()
        ' With the probe stopped, the first reading must become "***" and the recorded version
        ' must be cleared.
        session.StopProbe()
        Try
            session.WaitUntil(Function() session.Main.ListView1.Items(1).SubItems(1).Text = "***" And CalriRen.My.MyProject.Forms.VersionForm.versionString = "", 40)
        Finally
            session.StartProbe()
        End Try
        session.WaitUntil(Function() IsNumeric(session.Main.ListView1.Items(1).SubItems(1).Text), 40)
        ' Start-up runs again: its "ver" records the version anew, the progress bar goes, and the
        ' table it clears fills again.
        session.WaitUntil(Function() CalriRen.My.MyProject.Forms.VersionForm.versionString = session.ProbeInfo("version") And Not session.Main.ToolStripProgressBar1.Visible, 60)
        ' Idle means three things together: the status label again begins with "SS: ", no commands
        ' are queued, and the table has a data row with a number.
        session.WaitUntil(Function() session.Main.ToolStripStatusLabel1.Text.StartsWith("SS: ") And session.Main.commandsToExecute = "" AndAlso session.Main.ListView1.Items.Count > 1 AndAlso IsNumeric(session.Main.ListView1.Items(1).SubItems(1).Text), 60)
    End Sub

    <Fact>
    Public Sub Graphing_ShowsAGraphPerScrolledParameter()
        Dim names() As String = session.Scrolled()
        session.OnUi(Sub() session.Main.GraphingToolStripMenuItem.PerformClick())
        ' The Graphs form is fetched through OnUi, so it is the instance the menu click showed.
        Dim graphs As CalriRen.Graphs = session.OnUi(Function() CalriRen.My.MyProject.Forms.Graphs)
        session.OnUi(Sub()
                         Assert.True(graphs.Visible)
                         For i As Integer = 0 To names.Length - 1
                             ' Graphs are ordered as the scrolled names are, with each title the
                             ' name with underscores turned into spaces.
                             Assert.Equal(names(i).Replace("_", " "), graphs.GraphArray(i).sensorTitle)
                         Next
                         Assert.True(graphs.GraphArray(0).Visible And graphs.GraphArray(1).Visible)
                     End Sub)
        ' Once the ring has wrapped back to slot 0, the newest reading is in the top slot.
        Dim scale As Reflection.MethodInfo = GetType(CalriRen.Graph).GetMethod("graphScale", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        session.WaitUntil(Function() graphs.graphArrayFull And graphs.currentStart = 0 AndAlso graphs.GraphArray(0).GraphCurLabel.Text = scale.Invoke(graphs.GraphArray(0), New Object() {graphs.GraphArray(0).dataSet(graphs.GraphArray(0).NUMOFPOINTS)}).ToString(), 250)
        session.OnUi(Sub() graphs.Button2.PerformClick())
    End Sub

    <Fact>
    Public Sub CircLogAndWipe_SendTheirCommandsAndTheMenuFollows()
        ' The wipe count is read before the click, so the test can expect exactly one more
        ' afterwards.
        Dim wipes As Integer = CInt(session.ProbeInfo("wipecycles"))
        session.OnUi(Sub() session.Main.TurnCirculatorOn.PerformClick())
        ' Each toggle is checked twice: first on the probe through ProbeInfo, then on the
        ' program's menu text.
        ProbeSession.WaitFor(Function() session.ProbeInfo("circ") = "1", 10)
        ' The menu text is read once, after this fixed pause, rather than polled.
        Threading.Thread.Sleep(2500)
        Assert.Equal("Circ ON", session.OnUi(Function() session.Main.TurnCirculatorOn.Text))
        session.OnUi(Sub() session.Main.TurnCirculatorOn.PerformClick())
        ProbeSession.WaitFor(Function() session.ProbeInfo("circ") = "0", 10)
        session.WaitUntil(Function() session.Main.TurnCirculatorOn.Text = "Circ OFF", 10)

        session.OnUi(Sub() session.Main.Logging.PerformClick())
        ProbeSession.WaitFor(Function() session.ProbeInfo("logging") = "on", 15)
        ' Waiting also for an empty command queue keeps the next click from landing while the
        ' logging command is still pending.
        session.WaitUntil(Function() session.Main.Logging.Text = "Log ON" And session.Main.commandsToExecute = "", 15)
        session.OnUi(Sub() session.Main.Logging.PerformClick())
        ProbeSession.WaitFor(Function() session.ProbeInfo("logging") = "off", 15)
        session.WaitUntil(Function() session.Main.Logging.Text = "Log OFF" And session.Main.commandsToExecute = "", 15)

        session.OnUi(Sub() session.Main.WipeOneCycle.PerformClick())
        ProbeSession.WaitFor(Function() CInt(session.ProbeInfo("wipecycles")) = wipes + 1, 10)
    End Sub

    <Fact>
    Public Sub ScrollInterval_ChangesHowOftenDataComesAndIsSaved()
        ' Two different intervals are chosen, so a change is seen whichever value was set before.
        ' "1" comes last, and that is the value checked in the saved file.
        For Each choice As String In New String() {"2", "1"}
            ' The click is posted and the dialog is picked up by WaitForForm, instead of being run
            ' through OnUi.
            session.Post(Sub() session.Main.ScrollIntervalToolStripMenuItem.PerformClick())
            Dim dialog As CalriRen.ScrollSetup = session.WaitForForm(Of CalriRen.ScrollSetup)(10)
            session.OnUi(Sub()
                             For Each c As Control In dialog.GroupBox1.Controls
                                 ' The radio button whose text equals the choice is checked; the
                                 ' others are left as they are.
                                 If c.Text = choice Then CType(c, RadioButton).Checked = True
                             Next
                             dialog.OK.PerformClick()
                         End Sub)
            ProbeSession.WaitFor(Function() session.ProbeInfo("scrollinterval") = choice, 15)
            session.WaitUntil(Function() session.Main.commandsToExecute = "", 15)
            Assert.Equal(choice, session.OnUi(Function() session.Main.savedSettings.ScrollInterval.ToString()))
        Next
        session.OnUi(Sub() session.Main.savedSettings.SaveSettings())
        Assert.Contains("ScrollInterval=1", File.ReadAllText("/My Documents/settings.txt"))
    End Sub

    <Fact>
    Public Sub SensorsAndParams_OkWithAnotherSetRewritesTheProbesListAndTheTable()
        Dim before() As String = session.Scrolled()
        ' The dialog lists names with spaces, so the last scrolled name is converted before it is
        ' looked up there.
        Dim dropped As String = before(before.Length - 1).Replace("_", " ")
        ChangeCheckedParameter(dropped, False)
        ProbeSession.WaitFor(Function() session.Scrolled().Length = before.Length - 1, 20)
        ' After the drop, the table has one row fewer: the header plus before.Length - 1 data
        ' rows.
        session.WaitUntil(Function() session.Main.ListView1.Items.Count = before.Length, 20)
        ChangeCheckedParameter(dropped, True)
        ProbeSession.WaitFor(Function() session.Scrolled().Length = before.Length, 20)
        session.WaitUntil(Function() session.Main.ListView1.Items.Count = before.Length + 1, 20)
        ' The names are compared sorted, because re-adding a parameter may change its place in the
        ' probe's list.
        Assert.Equal(before.OrderBy(Function(n) n), session.Scrolled().OrderBy(Function(n) n))
    End Sub

    <Fact>
    Public Sub SensorsAndParams_ListsAParameterWhoseNameIsInsideAnothersAndACustomOneThatBeginsOne()
        session.Post(Sub() session.Main.SensorInfoToolStripMenuItem.PerformClick())
        Dim dialog As CalriRen.SensorInfo = session.WaitForForm(Of CalriRen.SensorInfo)(10)
        session.OnUi(Sub()
                         Dim rows() As ListViewItem = dialog.ListView1.Items.Cast(Of ListViewItem)().ToArray()
                         ' Single fails if the name matches no row or more than one, so "pH" and
                         ' "Temp" must each appear exactly once.
                         Assert.Equal("PH", rows.Single(Function(r) r.Text = "pH").SubItems(1).Text)
                         Assert.Equal("none", rows.Single(Function(r) r.Text = "Temp").SubItems(1).Text)
                         dialog.CanButton.PerformClick()
                     End Sub)
        session.WaitUntil(Function() Not dialog.Visible, 10)
    End Sub

    Private Sub ChangeCheckedParameter(ByVal name As String, ByVal checked As Boolean)
        session.Post(Sub() session.Main.SensorInfoToolStripMenuItem.PerformClick())
        Dim dialog As CalriRen.SensorInfo = session.WaitForForm(Of CalriRen.SensorInfo)(10)
        session.OnUi(Sub()
                         ' First throws if the dialog has no row with that text.
                         Dim row As ListViewItem = dialog.ListView1.Items.Cast(Of ListViewItem)().First(Function(r) r.Text = name)
                         row.Checked = checked
                         dialog.OKbutton.PerformClick()
                     End Sub)
    End Sub

    <Fact>
    Public Sub SetBP_ConvertsBothWaysReadsTheProbeAndSendsTheValue()
        session.Post(Sub() session.Main.SetBPToolStripMenuItem.PerformClick())
        Dim dialog As CalriRen.SetBP = session.WaitForForm(Of CalriRen.SetBP)(10)
        session.OnUi(Sub()
                         dialog.ELTextBox.Text = "1000"
                         ' Typing 1000 into ELTextBox must fill BPTextBox with a value from 732.9
                         ' to 733.0.
                         Assert.InRange(CDbl(dialog.BPTextBox.Text), 732.9, 733.0)
                         dialog.BPTextBox.Text = "760"
                         ' Typing 760 into BPTextBox must give an ELTextBox value within 0.5 of
                         ' zero.
                         Assert.InRange(CDbl(dialog.ELTextBox.Text), -0.5, 0.5)
                         Assert.True(dialog.CheckBP.Enabled)
                     End Sub)
        Threading.Thread.Sleep(2000)
        session.OnUi(Sub() dialog.Button4.PerformClick())
        ' Button4 must bring the probe's own bp value into the text box.
        session.WaitUntil(Function() dialog.BPTextBox.Text = session.ProbeInfo("bp"), 10)
        session.OnUi(Sub() dialog.CheckBP.PerformClick())
        ' After CheckBP, the text box must no longer equal the probe's value.
        session.WaitUntil(Function() dialog.BPTextBox.Text <> session.ProbeInfo("bp"), 10)
        session.OnUi(Sub()
                         dialog.BPTextBox.Text = "745.5"
                         dialog.Button1.PerformClick()
                     End Sub)
        ' Button1 sends the typed 745.5, which the probe must then report.
        ProbeSession.WaitFor(Function() session.ProbeInfo("bp") = "745.5", 15)
        session.WaitUntil(Function() session.Main.commandsToExecute = "", 15)
    End Sub

End Class

''' <summary>About and Exit, in a session of their own: Exit ends the program that the session started.</summary>
<Collection("ExitTests")>
Public Class ExitTests
    Private ReadOnly session As ProbeSession

    Public Sub New(ByVal session As ProbeSession)
        Me.session = session
    End Sub

    <Fact>
    Public Sub AboutAndExit_ShowTheVersionThenSaveTheSettingsAndCloseThePort()
        session.Post(Sub() session.Main.AboutButton.PerformClick())
        ' The message must end with a version made of digits and dots, followed by "on 240x320".
        Assert.Matches("Version: [0-9.]+ on 240x320$", session.AnswerMessageBox("OK", 10))

        session.Post(Sub() session.Main.DOWarmupTimeToolStripMenuItem.PerformClick())
        Dim dialog As CalriRen.TimeSet = session.WaitForForm(Of CalriRen.TimeSet)(10)
        session.OnUi(Sub()
                         dialog.DateTimePicker1.Value = DateTime.Today.AddHours(1).AddMinutes(23).AddSeconds(45)
                         dialog.Button1.PerformClick()
                     End Sub)
        ' Only the time of day is compared, 01:23:45.
        session.WaitUntil(Function() session.Main.savedSettings.DOWarmupTime.TimeOfDay = New TimeSpan(1, 23, 45), 10)
        ' The port is captured before the program ends, so it can still be checked once the form
        ' is gone.
        Dim port As CalriRen.SerialPort = session.Main.mantaPort
        ' Clicking MenuItem9 must end the program, which WaitForExit waits for.
        session.Post(Sub() session.Main.MenuItem9.PerformClick())
        session.WaitForExit()
        Assert.False(port.IsOpen)
        ' Exiting writes the warm-up time in ISO form with today's date. For example, a date of
        ' yyyy-MM-dd is followed by T01:23:45.
        Assert.Contains("DOWarmupTime=" & DateTime.Today.ToString("yyyy-MM-dd") & "T01:23:45", File.ReadAllText("/My Documents/settings.txt"))

        ' A fresh start must read the same warm-up time back from the saved file.
        session.StartProgram()
        Assert.Equal(New TimeSpan(1, 23, 45), session.OnUi(Function() session.Main.savedSettings.DOWarmupTime.TimeOfDay))
    End Sub

End Class
