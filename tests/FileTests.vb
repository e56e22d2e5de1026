''' <summary>The probe's files, through the program's own menu items and forms.</summary>
<Collection("FileTests")>
Public Class FileTests
    Private ReadOnly session As ProbeSession

    Public Sub New(ByVal session As ProbeSession)
        Me.session = session
    End Sub

    <Fact>
    Public Sub ManageFiles_ListsTheProbesFilesButNotCalLog()
        Dim names() As String = ListedFiles()
        Assert.Contains("LOG01", names)
        Assert.Contains("SITE_A", names)
        ' CAL.LOG is in the probe's files but must not be offered in the list.
        Assert.DoesNotContain("CAL.LOG", names)
    End Sub

    <Fact>
    Public Sub ManageFiles_ExportOfTwoSelectedFiles_WritesBothHeadedByTheirNames()
        ' The export folder gets a random eight-character suffix, so each run writes into an empty
        ' folder.
        Dim folder As String = Path.Combine(session.RunFolder, "exported-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(folder)
        ' The export location is saved here and restored in Finally, because Save As may change
        ' it.
        Dim saved As String = session.OnUi(Function() session.Main.savedSettings.exportFolderLocation)
        Try
            Dim form As CalriRen.FileForm = OpenFiles(session.Main.ManageMantaFilesToolStripMenuItem)
            session.OnUi(Sub() SelectRows(form.ListView1, "LOG01", "SITE_A"))
            session.Post(Sub() form.Button1.PerformClick())
            ' A user takes more than three seconds over Save As.
            Threading.Thread.Sleep(4500)
            ' Only the first file's path is entered, as LOG01.csv. SITE_A is expected next to it
            ' under its own name, with no extension.
            AnswerFileDialog(session, Path.Combine(folder, "LOG01.csv"), 10)
            Assert.Equal("All Files Written", session.AnswerMessageBox("OK", 30))
            ' Viewing a file leaves its exported copy in place.
            session.WaitUntil(Function() session.Main.commandsToExecute = "", 15)
            session.OnUi(Sub() SelectRows(form.ListView1, "SITE_A"))
            session.Post(Sub() form.Button2.PerformClick())
            CloseView(session, WaitForView(session, "Viewing SITE_A", 20))
            CloseFiles(form)
            Dim first As String = File.ReadAllText(Path.Combine(folder, "LOG01.csv"))
            Dim second As String = File.ReadAllText(Path.Combine(folder, "SITE_A"))
            ' Each exported file begins with its name on a line of its own. It must also hold the
            ' last line of the example file it came from.
            Assert.StartsWith("LOG01" & vbCrLf, first)
            Assert.Contains(Example("LOG01").Last(), first)
            Assert.StartsWith("SITE_A" & vbCrLf, second)
            Assert.Contains(Example("SITE_A").Last(), second)
        Finally
            session.OnUi(Sub() session.Main.savedSettings.exportFolderLocation = saved)
        End Try
    End Sub

    <Fact>
    Public Sub ManageFiles_ViewShowsTheSelectedFileInATable()
        Dim form As CalriRen.FileForm = OpenFiles(session.Main.ManageMantaFilesToolStripMenuItem)
        session.OnUi(Sub() SelectRows(form.ListView1, "SITE_A"))
        session.Post(Sub() form.Button2.PerformClick())
        Dim view As CalriRen.ViewFile = WaitForView(session, "Viewing SITE_A", 20)
        ' The example's first line is its header, so the remaining lines are the rows the table
        ' must show.
        Dim rows() As String = Example("SITE_A").Skip(1).ToArray()
        Try
            session.OnUi(Sub()
                             Assert.Equal("DATE", view.ListView1.Columns(0).Text)
                             Assert.Equal(rows.Length, view.ListView1.Items.Count)
                             ' The first row's third field must appear in the third column of the
                             ' table's first item.
                             Assert.Equal(rows(0).Split(","c)(2), view.ListView1.Items(0).SubItems(2).Text)
                         End Sub)
        Finally
            CloseView(session, view)
            CloseFiles(form)
        End Try
    End Sub

    <Fact>
    Public Sub ManageFiles_DeleteRemovesTheFileFromTheProbeAndTheList()
        Try
            Dim form As CalriRen.FileForm = OpenFiles(session.Main.ManageMantaFilesToolStripMenuItem)
            session.OnUi(Sub() SelectRows(form.ListView1, "SITE_A"))
            session.Post(Sub() form.Button3.PerformClick())
            Assert.Equal("Are you Sure?", session.AnswerMessageBox("OK", 10))
            ' The file must disappear from the probe's state folder, and then from both the open
            ' list and a fresh listing.
            ProbeSession.WaitFor(Function() Not File.Exists(ProbeFile("SITE_A")), 10)
            Assert.DoesNotContain("SITE_A", session.OnUi(Function() ListTexts(form.ListView1)))
            CloseFiles(form)
            Assert.DoesNotContain("SITE_A", ListedFiles())
        Finally
            ' The file is copied back from the example set even if the test failed partway.
            RestoreProbeFile("SITE_A")
        End Try
    End Sub

    <Fact>
    Public Sub ManageFiles_EmptyLeavesTheFileWithNoRows()
        Try
            Dim form As CalriRen.FileForm = OpenFiles(session.Main.ManageMantaFilesToolStripMenuItem)
            session.OnUi(Sub() SelectRows(form.ListView1, "LOG01"))
            session.Post(Sub() form.Button4.PerformClick())
            ' Emptying must leave the probe's file at zero bytes. The list's second column must
            ' show "0", both right away and after the list is reopened.
            ProbeSession.WaitFor(Function() New FileInfo(ProbeFile("LOG01")).Length = 0, 10)
            Assert.Equal("0", session.OnUi(Function() form.ListView1.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "LOG01").SubItems(1).Text))
            CloseFiles(form)
            form = OpenFiles(session.Main.ManageMantaFilesToolStripMenuItem)
            Assert.Equal("0", session.OnUi(Function() form.ListView1.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "LOG01").SubItems(1).Text))
            CloseFiles(form)
        Finally
            RestoreProbeFile("LOG01")
        End Try
    End Sub

    <Fact>
    Public Sub ManageFiles_DeleteOfAFileNoLongerOnTheProbe_ShowsTheProbesErrorAndRelists()
        Try
            Dim form As CalriRen.FileForm = OpenFiles(session.Main.ManageMantaFilesToolStripMenuItem)
            ' The file is removed from the probe after the list was filled, so the program still
            ' offers it.
            File.Delete(ProbeFile("SITE_A"))
            session.OnUi(Sub() SelectRows(form.ListView1, "SITE_A"))
            session.Post(Sub() form.Button3.PerformClick())
            ' The first message box is answered without checking its text. The second must carry
            ' the probe's error.
            session.AnswerMessageBox("OK", 10)
            Assert.Contains("ERR: no such file", session.AnswerMessageBox("OK", 10))
            session.WaitUntil(Function() session.Main.commandsToExecute = "", 10)
            Dim names() As String = session.OnUi(Function() ListTexts(form.ListView1))
            CloseFiles(form)
            Assert.Contains("LOG01", names)
            ' After the error the list is fetched again. LOG01 stays, and the removed file is
            ' gone.
            Assert.DoesNotContain("SITE_A", names)
        Finally
            RestoreProbeFile("SITE_A")
        End Try
    End Sub

    <Fact>
    Public Sub ExportAllFiles_OpensTheFileListWithEveryFileSelected()
        Dim form As CalriRen.FileForm = OpenFiles(session.Main.ExportAllFiles)
        ' At least one file must be listed, so an empty list does not pass as "all selected".
        Dim allSelected As Boolean = session.OnUi(Function() form.ListView1.Items.Count > 0 AndAlso form.ListView1.SelectedItems.Count = form.ListView1.Items.Count)
        CloseFiles(form)
        Assert.True(allSelected)
    End Sub

    <Fact>
    Public Sub CalRecord_ShowsTheProbesCalLogWithoutASaveButton()
        session.OnUi(Sub() session.Main.CalRecordToolStripMenuItem.PerformClick())
        Dim view As CalriRen.ViewFile = WaitForView(session, "Viewing cal.log", 20)
        ' The table's first columns must match the example cal.log header, field by field. Any
        ' further columns are not checked.
        Dim header() As String = Example("CAL.LOG")(0).Split(","c)
        Try
            session.OnUi(Sub()
                             Assert.Equal(header, view.ListView1.Columns.Cast(Of ColumnHeader)().Take(header.Length).Select(Function(c) c.Text).ToArray())
                             Assert.False(view.Button1.Visible)
                         End Sub)
        Finally
            CloseView(session, view)
            session.WaitUntil(Function() session.Main.commandsToExecute = "", 10)
        End Try
    End Sub

    <Fact>
    Public Sub SetLogFile_ATypedNameAndYesMakeTheProbeLogToIt()
        ' The name is "SS" followed by six upper-case hex characters, so it never matches an
        ' existing probe file.
        Dim name As String = "SS" & Guid.NewGuid().ToString("N").Substring(0, 6).ToUpperInvariant()
        Try
            ChooseLogFile(name, False)
            Assert.Equal("on", session.ProbeInfo("logging"))
            Assert.Equal(name, session.ProbeInfo("logfile"))
            Assert.True(File.Exists(ProbeFile(name)))
            Assert.Equal("Log ON", session.OnUi(Function() session.Main.Logging.Text))
        Finally
            ' Cleanup turns logging off, picks LOG01 again (which turns logging back on), turns it
            ' off once more, and then deletes the test file.
            LoggingOff()
            ChooseLogFile("LOG01", True)
            LoggingOff()
            File.Delete(ProbeFile(name))
        End Try
    End Sub

    <Fact>
    Public Sub ExportFolder_ChosenInTheTreeIsKeptAndUsedBySnapshotLocations()
        Dim name As String = "calriren-folder-" & Guid.NewGuid().ToString("N").Substring(0, 8)
        ' The folder is made under /tmp with one CSV file in it, so the snapshot list has exactly
        ' one entry to show.
        Dim folder As String = Path.Combine("/tmp", name)
        Directory.CreateDirectory(folder)
        File.WriteAllText(Path.Combine(folder, "there.csv"), "Date,Time" & vbCrLf)
        Dim saved As String = session.OnUi(Function() session.Main.savedSettings.exportFolderLocation)
        Try
            session.Post(Sub() session.Main.SetExportFileLocationToolStripMenuItem.PerformClick())
            ' Answering No to keeping the current export folder is what brings up the folder
            ' browser.
            Assert.Equal("Export to " & saved & "?", session.AnswerMessageBox("No", 10))
            Dim browser As CalriRen.FolderBrowserDialog1 = session.WaitForForm(Of CalriRen.FolderBrowserDialog1)(10)
            session.OnUi(Sub()
                             Dim tree As TreeView = browser.Controls.OfType(Of TreeView)().First()
                             ' The tree is walked from its root: first the "tmp" node under the
                             ' root's first node, then the new folder inside it.
                             tree.SelectedNode = tree.Nodes(0).Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = "tmp")
                             tree.SelectedNode = tree.SelectedNode.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = name)
                         End Sub)
            session.Post(Sub() browser.Button2.PerformClick())
            session.WaitUntil(Function() Not browser.Visible, 10)
            ' Backslashes in the kept path are turned into slashes before it is compared with the
            ' folder.
            Assert.Equal(folder, session.OnUi(Function() session.Main.savedSettings.exportFolderLocation).Replace("\", "/"))
            session.Post(Sub() session.Main.SetSnapshotLocation.PerformClick())
            Dim locations As CalriRen.SSFileForm = session.WaitForForm(Of CalriRen.SSFileForm)(10)
            Dim listed() As String = session.OnUi(Function() ListTexts(locations.ListView1))
            session.Post(Sub() locations.Button5.PerformClick())
            session.WaitUntil(Function() Not locations.Visible, 10)
            Assert.Single(listed)
            Assert.EndsWith("there.csv", listed(0))
        Finally
            ' Any message box still open is dismissed within two seconds. If none appears, the
            ' timeout is ignored.
            Try
                session.AnswerMessageBox("OK", 2)
            Catch ex As TimeoutException
            End Try
            session.OnUi(Sub() session.Main.savedSettings.exportFolderLocation = saved)
            ' The folder and its CSV are deleted only after the export location has been set back.
            Directory.Delete(folder, True)
        End Try
    End Sub

    ''' <summary>Opens the file list by a menu item and waits until the probe's listing is in.</summary>
    Private Function OpenFiles(ByVal item As MenuItem) As CalriRen.FileForm
        session.Post(Sub() item.PerformClick())
        Dim form As CalriRen.FileForm = session.WaitForForm(Of CalriRen.FileForm)(10)
        ' The form is returned only once the queue is empty, that is, once the probe's listing has
        ' come in.
        session.WaitUntil(Function() session.Main.commandsToExecute = "", 15)
        Return form
    End Function

    ''' <summary>
    ''' Closes the file list and waits until scrolling is back on and late replies are in (the
    ''' program takes a reply it did not wait for as the next command's).
    ''' </summary>
    Private Sub CloseFiles(ByVal form As CalriRen.FileForm)
        session.Post(Sub() form.Button5.PerformClick())
        session.WaitUntil(Function() Not form.Visible AndAlso session.Main.commandsToExecute = "", 15)
        ' The queue is checked again after the pause, to catch commands that late replies set off.
        Threading.Thread.Sleep(1500)
        session.WaitUntil(Function() session.Main.commandsToExecute = "", 15)
    End Sub

    ''' <summary>The names Manage Manta 2 Files lists after a fresh listing.</summary>
    Private Function ListedFiles() As String()
        Dim form As CalriRen.FileForm = OpenFiles(session.Main.ManageMantaFilesToolStripMenuItem)
        Dim names() As String = session.OnUi(Function() ListTexts(form.ListView1))
        CloseFiles(form)
        Return names
    End Function

    ''' <summary>Set Log File: types or picks name, OK, and Yes to "Turn Logging On?".</summary>
    Private Sub ChooseLogFile(ByVal name As String, ByVal pick As Boolean)
        session.Post(Sub() session.Main.SetLogFileNameToolStripMenuItem.PerformClick())
        Dim form As CalriRen.NewMantaLog = session.WaitForForm(Of CalriRen.NewMantaLog)(10)
        ' With pick set, the name is selected in the list; otherwise it is typed into TextBox1.
        session.OnUi(Sub() If pick Then SelectRows(form.ListView1, name) Else form.TextBox1.Text = name)
        session.Post(Sub() form.Button1.PerformClick())
        Assert.Equal("Turn Logging On?", session.AnswerMessageBox("Yes", 10))
        ' Answering Yes must both switch logging on and set the chosen name as the probe's log
        ' file.
        ProbeSession.WaitFor(Function() session.ProbeInfo("logging") = "on" AndAlso session.ProbeInfo("logfile") = name, 20)
        session.WaitUntil(Function() session.Main.commandsToExecute = "", 20)
    End Sub

    Private Sub LoggingOff()
        ' The menu item is clicked only while it reads "Log ON", because a click toggles logging.
        ' The wait for "off" below runs in either case.
        If session.OnUi(Function() session.Main.Logging.Text) = "Log ON" Then
            session.OnUi(Sub() session.Main.Logging.PerformClick())
        End If
        ProbeSession.WaitFor(Function() session.ProbeInfo("logging") = "off", 20)
        session.WaitUntil(Function() session.Main.commandsToExecute = "", 20)
    End Sub

    Private Function ProbeFile(ByVal name As String) As String
        Return Path.Combine(session.StateFolder, "files", name)
    End Function

    Private Shared Function Example(ByVal name As String) As String()
        ' The examples are read from the state/files folder under the test's base directory. These
        ' are the files the probe started with.
        Return File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "state", "files", name))
    End Function

    Private Sub RestoreProbeFile(ByVal name As String)
        ' The example copy overwrites whatever the test left in the probe's folder, or puts the
        ' file back if it was deleted.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "state", "files", name), ProbeFile(name), True)
    End Sub
End Class

