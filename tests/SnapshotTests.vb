Imports System.Threading

''' <summary>Answers Mono's own file dialog (SaveFileDialog), which the program shows modally.</summary>
Friend Module FileDialogAnswer
    ''' <summary>
    ''' Waits for the open file dialog, types path into its file-name box and presses its Save
    ''' button. The press is posted, as the dialog may open a message box of its own.
    ''' </summary>
    Friend Sub AnswerFileDialog(ByVal session As ProbeSession, ByVal path As String, ByVal seconds As Integer)
        ' Private instance fields of the dialog's internals are read by reflection.
        Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Dim dialog As FileDialog = Nothing
        ' Polls every 100 ms on the UI thread for a visible form named DialogForm whose private
        ' owner field holds a FileDialog. A DialogForm without one is skipped and polling goes on
        ' until the timeout.
        session.WaitUntil(Function()
                              For Each f As Form In Application.OpenForms
                                  If f.GetType().Name = "DialogForm" AndAlso f.Visible Then
                                      dialog = TryCast(f.GetType().GetField("owner", flags).GetValue(f), FileDialog)
                                      If dialog IsNot Nothing Then Return True
                                  End If
                              Next
                              Return False
                          End Function, seconds)
        ' The fields are looked up on GetType(FileDialog) and not on dialog.GetType(), because
        ' reflection does not return private fields declared on a base type. The path is typed and
        ' the button fetched in one UI call.
        Dim save As Button = session.OnUi(Function()
                                              CType(GetType(FileDialog).GetField("fileNameComboBox", flags).GetValue(dialog), ComboBox).Text = path
                                              Return CType(GetType(FileDialog).GetField("openSaveButton", flags).GetValue(dialog), Button)
                                          End Function)
        session.Post(Sub() save.PerformClick())
    End Sub

    ''' <summary>The open ViewFile with that title; earlier ones may still be open.</summary>
    Friend Function WaitForView(ByVal session As ProbeSession, ByVal title As String, ByVal seconds As Integer) As CalriRen.ViewFile
        Dim found As CalriRen.ViewFile = Nothing
        session.WaitUntil(Function()
                              ' Matching on the title, which the tests pass as the file's full
                              ' path, ignores ViewFile forms that are still open for other files.
                              found = Application.OpenForms.OfType(Of CalriRen.ViewFile)().FirstOrDefault(Function(v) v.Visible AndAlso v.Text = title)
                              Return found IsNot Nothing
                          End Function, seconds)
        Return found
    End Function

    ''' <summary>Closes a ViewFile with its Close button and waits until it is gone.</summary>
    Friend Sub CloseView(ByVal session As ProbeSession, ByVal view As CalriRen.ViewFile)
        session.OnUi(Sub() view.Button2.PerformClick())
        ' Either outcome counts as gone, so the helper holds whether the form closes by hiding or
        ' by being disposed.
        session.WaitUntil(Function() view.IsDisposed OrElse Not view.Visible, 10)
    End Sub

    ''' <summary>The first-column texts of a list (call on the UI thread).</summary>
    Friend Function ListTexts(ByVal list As ListView) As String()
        Return list.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray()
    End Function

    ''' <summary>Selects the rows whose first column is one of names, as a user's taps would (UI thread).</summary>
    Friend Sub SelectRows(ByVal list As ListView, ByVal ParamArray names() As String)
        For Each item As ListViewItem In list.Items
            ' Every item is set, true only for an exact match, so any earlier selection is
            ' cleared. Callers pass full paths because the list shows full paths.
            item.Selected = names.Contains(item.Text)
        Next
    End Sub
End Module

''' <summary>Snapshots, through the program's own buttons and forms.</summary>
<Collection("SnapshotTests")>
Public Class SnapshotTests
    ''' <summary>
    ''' One session is shared by every test in the SnapshotTests collection, so changed settings are
    ''' restored in Finally.
    ''' </summary>
    Private ReadOnly session As ProbeSession

    Public Sub New(ByVal session As ProbeSession)
        Me.session = session
    End Sub

    <Fact>
    Public Sub SnapshotLocations_ListsCsvFilesAndCreateNewSetsTheSnapshotFile()
        ' The file is created in the export folder so that the locations form lists it.
        Dim listed As String = NewFile("listed.csv", "Date,Time" & vbCrLf)
        ' This path does not exist yet, so Create New takes it without asking about overwriting.
        Dim created As String = Path.Combine(session.ExportFolder, Guid.NewGuid().ToString("N") & ".csv")
        ' The test changes both the snapshot file and the export folder, and RestoreLocations puts
        ' both back in Finally.
        Dim saved() As String = SaveLocations()
        Try
            Dim form As CalriRen.SSFileForm = OpenLocations()
            Assert.Contains(listed, session.OnUi(Function() ListTexts(form.ListView1)))
            ' Create New opens a modal save dialog, so the click is posted and the dialog is
            ' answered from this thread.
            session.Post(Sub() form.Button1.PerformClick())
            AnswerFileDialog(session, created, 10)
            session.WaitUntil(Function() Not form.Visible, 10)
            Assert.Equal(created, session.OnUi(Function() session.Main.savedSettings.SnapshotFileLocation))
            ' An export folder that is gone is reported, and the list is not opened.
            Dim gone As String = Path.Combine(session.ExportFolder, "gone")
            ' Points the export folder at a subfolder that was never created. The message box text
            ' must then contain that path.
            session.OnUi(Sub() session.Main.savedSettings.exportFolderLocation = gone)
            session.Post(Sub() session.Main.SetSnapshotLocation.PerformClick())
            Assert.Contains(gone, session.AnswerMessageBox("OK", 10))
            Assert.False(session.OnUi(Function() Application.OpenForms.OfType(Of CalriRen.SSFileForm)().Any(Function(f) f.Visible)))
        Finally
            RestoreLocations(saved)
        End Try
    End Sub

    <Fact>
    Public Sub SnapshotLocations_CreateNewOnAnExistingFile_OverwriteDeletesItAppendKeepsIt()
        Dim kept As String = NewFile("kept.csv", "Date,Time" & vbCrLf)
        Dim gone As String = NewFile("gone.csv", "Date,Time" & vbCrLf)
        Dim saved() As String = SaveLocations()
        Try
            ' Append (Button2) must keep the file and make it the snapshot file. Overwrite
            ' (Button1) must delete it and still select its path.
            CreateNewOverExisting(kept, False)
            Assert.True(File.Exists(kept))
            Assert.Equal(kept, session.OnUi(Function() session.Main.savedSettings.SnapshotFileLocation))
            CreateNewOverExisting(gone, True)
            Assert.False(File.Exists(gone))
            Assert.Equal(gone, session.OnUi(Function() session.Main.savedSettings.SnapshotFileLocation))
        Finally
            RestoreLocations(saved)
        End Try
    End Sub

    <Fact>
    Public Sub SnapshotLocations_SelectToUseMakesTheSelectedFileTheSnapshotFile()
        Dim chosen As String = NewFile("chosen.csv", "Date,Time" & vbCrLf)
        Dim saved() As String = SaveLocations()
        Try
            Dim form As CalriRen.SSFileForm = OpenLocations()
            session.OnUi(Sub() SelectRows(form.ListView1, chosen))
            ' Select to Use takes the row selected above and closes the form.
            session.Post(Sub() form.Button2.PerformClick())
            session.WaitUntil(Function() Not form.Visible, 10)
            Assert.Equal(chosen, session.OnUi(Function() session.Main.savedSettings.SnapshotFileLocation))
        Finally
            RestoreLocations(saved)
        End Try
    End Sub

    <Fact>
    Public Sub SnapshotLocations_ViewShowsTheSelectedFileInATable()
        ' One header and one data row, so the view should have a single item with Temp as column 2
        ' and 18.85 as its third cell.
        Dim shown As String = NewFile("shown.csv", "Date,Time,Temp" & vbCrLf & "06/03/2024,09:00:00,18.85" & vbCrLf)
        Dim form As CalriRen.SSFileForm = OpenLocations()
        session.OnUi(Sub() SelectRows(form.ListView1, shown))
        session.Post(Sub() form.Button3.PerformClick())
        Dim view As CalriRen.ViewFile = WaitForView(session, shown, 10)
        session.OnUi(Sub()
                         Assert.Equal("Temp", view.ListView1.Columns(2).Text)
                         Assert.Equal(1, view.ListView1.Items.Count)
                         Assert.Equal("18.85", view.ListView1.Items(0).SubItems(2).Text)
                     End Sub)
        CloseView(session, view)
        ' A listed file that is gone by the time View is pressed is reported.
        File.Delete(shown)
        session.Post(Sub() form.Button3.PerformClick())
        Assert.Contains(shown, session.AnswerMessageBox("OK", 10))
        ' Button5 closes the locations form, which stays open after the message.
        session.Post(Sub() form.Button5.PerformClick())
        session.WaitUntil(Function() Not form.Visible, 10)
    End Sub

    <Fact>
    Public Sub SnapshotLocations_DeleteRemovesTheSelectedFileAfterConfirming()
        Dim doomed As String = NewFile("doomed.csv", "Date,Time" & vbCrLf)
        Dim form As CalriRen.SSFileForm = OpenLocations()
        session.OnUi(Sub() SelectRows(form.ListView1, doomed))
        ' Delete asks "Are you Sure?" first. Answering OK removes the file and closes the form.
        session.Post(Sub() form.Button4.PerformClick())
        Assert.Equal("Are you Sure?", session.AnswerMessageBox("OK", 10))
        session.WaitUntil(Function() Not form.Visible, 10)
        Assert.False(File.Exists(doomed))
    End Sub

    <Fact>
    Public Sub Snapshot_WritesTheNextDataLineUnderAHeaderAndShowsTheNotice()
        Dim snap As String = Path.Combine(session.ExportFolder, Guid.NewGuid().ToString("N") & ".csv")
        Dim saved() As String = SaveLocations()
        Try
            session.OnUi(Sub() session.Main.savedSettings.SnapshotFileLocation = snap)
            session.OnUi(Sub() session.Main.TakeaSnapshot.PerformClick())
            ' Exactly two lines, the header and one data line, show that a single snapshot made
            ' the file and wrote one row.
            ProbeSession.WaitFor(Function() File.Exists(snap) AndAlso File.ReadAllLines(snap).Length = 2, 10)
            Dim notice As CalriRen.CustomMessageBox = session.WaitForForm(Of CalriRen.CustomMessageBox)(10)
            Assert.StartsWith("Snapshot taken successfully", session.OnUi(Function() notice.Line1))
            Dim lines() As String = File.ReadAllLines(snap)
            Assert.Equal(ExpectedHeader(), lines(0))
            Dim fields() As String = lines(1).Split(","c)
            ' A row holds the date, the time, n readings and the annotation. With n = 3, fields 2
            ' to 4 are numeric and field 5 is the annotation, which is empty for a plain snapshot.
            Dim n As Integer = session.Scrolled().Length
            Assert.True(IsDate(fields(0) & " " & fields(1)), lines(1))
            Assert.All(fields.Skip(2).Take(n), Sub(v) Assert.True(IsNumeric(v), lines(1)))
            Assert.Equal("", fields(2 + n))
        Finally
            RestoreLocations(saved)
        End Try
    End Sub

    <Fact>
    Public Sub Snapshot_AccessDeniedThenOk_WritesTheNextDataLine()
        Dim snap As String = Path.Combine(session.ExportFolder, Guid.NewGuid().ToString("N") & ".csv")
        Dim saved() As String = SaveLocations()
        ' A directory at the snapshot path makes writing the file fail, which brings up the Access
        ' denied box.
        Directory.CreateDirectory(snap)
        Try
            session.OnUi(Sub() session.Main.savedSettings.SnapshotFileLocation = snap)
            ' The box is the notice's form: an earlier snapshot's notice must have closed itself.
            session.WaitUntil(Function() session.Main.commandsToExecute = "" AndAlso Not Application.OpenForms.OfType(Of CalriRen.CustomMessageBox)().Any(Function(f) f.Visible), 15)
            session.OnUi(Sub() session.Main.TakeaSnapshot.PerformClick())
            Dim denied As CalriRen.CustomMessageBox = Nothing
            session.WaitUntil(Function()
                                  ' Matching on the Line1 prefix keeps a leftover snapshot notice
                                  ' from being taken for the denied box.
                                  denied = Application.OpenForms.OfType(Of CalriRen.CustomMessageBox)().FirstOrDefault(Function(f) f.Visible AndAlso f.Line1.StartsWith("Access denied"))
                                  Return denied IsNot Nothing
                              End Function, 15)
            ' The directory is removed before Button1 is pressed, so the retry can create the file
            ' and write the header and one row.
            Directory.Delete(snap)
            session.OnUi(Sub() denied.Button1.PerformClick())
            ProbeSession.WaitFor(Function() File.Exists(snap) AndAlso File.ReadAllLines(snap).Length = 2, 15)
            Dim lines() As String = File.ReadAllLines(snap)
            Assert.Equal(ExpectedHeader(), lines(0))
            Assert.True(IsDate(lines(1).Split(","c)(0) & " " & lines(1).Split(","c)(1)), lines(1))
        Finally
            RestoreLocations(saved)
        End Try
    End Sub

    <Fact>
    Public Sub Snapshot_WithNoSnapshotFileChosen_WritesNothing()
        Dim saved() As String = SaveLocations()
        Dim before() As String = Directory.GetFiles(session.ExportFolder)
        Try
            session.OnUi(Sub() session.Main.savedSettings.SnapshotFileLocation = "")
            session.OnUi(Sub() session.Main.TakeaSnapshot.PerformClick())
            ' There is no event to wait on when nothing is written, so the test waits a fixed 3
            ' seconds before comparing the file listing.
            Thread.Sleep(3000)
            Assert.Equal(before, Directory.GetFiles(session.ExportFolder))
            ' No command may be left pending for the probe after a snapshot with no file.
            Assert.Equal("", session.OnUi(Function() session.Main.commandsToExecute))
        Finally
            RestoreLocations(saved)
        End Try
    End Sub

    <Fact>
    Public Sub AutomaticSnapshot_AppendsEveryDataLineUntilOff()
        Dim snap As String = Path.Combine(session.ExportFolder, Guid.NewGuid().ToString("N") & ".csv")
        Dim saved() As String = SaveLocations()
        Try
            session.OnUi(Sub() session.Main.savedSettings.SnapshotFileLocation = snap)
            session.SetCapture(True)
            ' Four lines, a header and at least three data lines, show that capture keeps
            ' appending.
            ProbeSession.WaitFor(Function() File.Exists(snap) AndAlso File.ReadAllLines(snap).Length >= 4, 15)
            session.SetCapture(False)
            Dim count As Integer = File.ReadAllLines(snap).Length
            ' After capture is off, the line count must stay the same over 3 seconds.
            Thread.Sleep(3000)
            Dim lines() As String = File.ReadAllLines(snap)
            Assert.Equal(count, lines.Length)
            Assert.Equal(ExpectedHeader(), lines(0))
            ' Each captured line must hold exactly the date, the time and one field per scrolled
            ' parameter, one field fewer than the header with its Annotation column.
            Assert.All(lines.Skip(1), Sub(l) Assert.Equal(2 + session.Scrolled().Length, l.Split(","c).Length))
        Finally
            ' Sets the flag directly, without the dialog, so a failed test leaves no capture
            ' running for the tests after it.
            session.OnUi(Sub() session.Main.captureIsOn = False)
            RestoreLocations(saved)
        End Try
    End Sub

    <Fact>
    Public Sub SnapshotAndAnnotate_OkWritesTheTypedAnnotationCancelLeavesItEmpty()
        Dim snap As String = Path.Combine(session.ExportFolder, Guid.NewGuid().ToString("N") & ".csv")
        Dim saved() As String = SaveLocations()
        Try
            session.OnUi(Sub() session.Main.savedSettings.SnapshotFileLocation = snap)
            ' OK writes the typed text into the first row. Cancel still takes a snapshot, so the
            ' file grows to three lines with an empty annotation.
            Annotate("near the bridge", True, 2)
            Annotate("not kept", False, 3)
            Dim n As Integer = session.Scrolled().Length
            Dim lines() As String = File.ReadAllLines(snap)
            Assert.Equal(ExpectedHeader(), lines(0))
            Assert.Equal("near the bridge", lines(1).Split(","c)(2 + n))
            Assert.Equal("", lines(2).Split(","c)(2 + n))
        Finally
            RestoreLocations(saved)
        End Try
    End Sub

    <Fact>
    Public Sub ViewSnapshotFile_ShowsTheRowsAndSaveAsCsvWritesThem()
        ' The sixth field is the annotation, which the view shows as SubItems(5).
        Dim row As String = "06/03/2024,09:00:00,18.85,7.10,510.2,at the dock"
        Dim snap As String = NewFile("viewed.csv", ExpectedHeader() & vbCrLf & row & vbCrLf & "06/03/2024,09:01:00,18.88,7.11,511.0," & vbCrLf)
        Dim target As String = Path.Combine(session.ExportFolder, Guid.NewGuid().ToString("N") & ".csv")
        Dim saved() As String = SaveLocations()
        Try
            session.OnUi(Sub() session.Main.savedSettings.SnapshotFileLocation = snap)
            session.OnUi(Sub() session.Main.ViewSnapshotFile.PerformClick())
            Dim view As CalriRen.ViewFile = WaitForView(session, snap, 10)
            session.OnUi(Sub()
                             Assert.Equal(2, view.ListView1.Items.Count)
                             Assert.Equal("at the dock", view.ListView1.Items(0).SubItems(5).Text)
                             ' Save as CSV must be offered when the snapshot file is viewed.
                             Assert.True(view.Button1.Visible)
                         End Sub)
            session.Post(Sub() view.Button1.PerformClick())
            AnswerFileDialog(session, target, 10)
            ' The save is confirmed by the target file containing the known row, not just by its
            ' existing.
            ProbeSession.WaitFor(Function() File.Exists(target) AndAlso File.ReadAllText(target).Contains(row), 10)
            Assert.Equal("All Files Written", session.AnswerMessageBox("OK", 10))
            CloseView(session, view)
        Finally
            RestoreLocations(saved)
        End Try
    End Sub

    ''' <summary>
    ''' The sequence is: the file dialog's own overwrite question is answered OK, then
    ''' AppendOverwrite is shown. Button1 overwrites and asks "Delete file and start over", answered
    ''' Yes. Button2 appends, with no further question.
    ''' </summary>
    Private Sub CreateNewOverExisting(ByVal existing As String, ByVal overwrite As Boolean)
        Dim form As CalriRen.SSFileForm = OpenLocations()
        session.Post(Sub() form.Button1.PerformClick())
        AnswerFileDialog(session, existing, 10)
        Assert.EndsWith("already exists. Do you want to overwrite it?", session.AnswerMessageBox("OK", 10))
        Dim ask As CalriRen.AppendOverwrite = session.WaitForForm(Of CalriRen.AppendOverwrite)(10)
        session.Post(Sub() If overwrite Then ask.Button1.PerformClick() Else ask.Button2.PerformClick())
        If overwrite Then Assert.StartsWith("Delete file and start over", session.AnswerMessageBox("Yes", 10))
        session.WaitUntil(Function() Not form.Visible, 10)
    End Sub

    Private Sub Annotate(ByVal text As String, ByVal ok As Boolean, ByVal linesAfter As Integer)
        ' The path is read first, so the line count can be checked on that file once the dialog is
        ' answered.
        Dim snap As String = session.OnUi(Function() session.Main.savedSettings.SnapshotFileLocation)
        ' A click while a reply is still due (Save as CSV's "scr -on") loses the snapshot.
        session.WaitUntil(Function() session.Main.TakeaSnapshotWithAnnotate.Enabled AndAlso session.Main.commandsToExecute = "", 15)
        session.Post(Sub() session.Main.TakeaSnapshotWithAnnotate.PerformClick())
        Dim form As CalriRen.AnnotateForm = session.WaitForForm(Of CalriRen.AnnotateForm)(10)
        session.OnUi(Sub() form.TextBox1.Text = text)
        ' Posted because the button closes the modal AnnotateForm and starts the snapshot. Either
        ' button leads to a new line.
        session.Post(Sub() If ok Then form.Button1.PerformClick() Else form.Button2.PerformClick())
        ' linesAfter is the file's expected total: 2 after the first call (header and row), 3
        ' after the second.
        ProbeSession.WaitFor(Function() File.Exists(snap) AndAlso File.ReadAllLines(snap).Length = linesAfter, 10)
    End Sub

    Private Function ExpectedHeader() As String
        ' Underscores in the scrolled names become spaces. Scrolled lines "Temp" and "pH_units"
        ' give "Date,Time,Temp,pH units,Annotation".
        Return "Date,Time," & String.Join(",", session.Scrolled().Select(Function(s) s.Replace("_", " "))) & ",Annotation"
    End Function

    Private Function NewFile(ByVal name As String, ByVal text As String) As String
        ' Eight hex digits of a fresh GUID go in front of the name, so a file is new on each run
        ' and can still be told apart by its name.
        Dim p As String = Path.Combine(session.ExportFolder, Guid.NewGuid().ToString("N").Substring(0, 8) & "-" & name)
        File.WriteAllText(p, text)
        Return p
    End Function

    Private Function OpenLocations() As CalriRen.SSFileForm
        ' The locations form is modal, so the click is posted and the form is fetched once it is
        ' visible.
        session.Post(Sub() session.Main.SetSnapshotLocation.PerformClick())
        Return session.WaitForForm(Of CalriRen.SSFileForm)(10)
    End Function

    Private Function SaveLocations() As String()
        Return session.OnUi(Function() New String() {session.Main.savedSettings.SnapshotFileLocation, session.Main.savedSettings.exportFolderLocation})
    End Function

    Private Sub RestoreLocations(ByVal saved() As String)
        session.OnUi(Sub()
                         session.Main.savedSettings.SnapshotFileLocation = saved(0)
                         session.Main.savedSettings.exportFolderLocation = saved(1)
                     End Sub)
    End Sub
End Class

''' <summary>A probe before version 2.2, whose data lines carry no circulator field.</summary>
Public Class OldProbeSession
    Inherits ProbeSession

    Public Sub New()
        ' Passes the version to the base constructor, which adds a version=2.10 line to the copied
        ' info.txt before the probe starts.
        MyBase.New("2.10")
    End Sub
End Class

''' <summary>
''' A collection of its own gives these tests a separate session and probe, created after the other
''' collections' sessions, one at a time.
''' </summary>
<CollectionDefinition("OldProbeTests")>
Public Class OldProbeTestsSession
    Implements ICollectionFixture(Of OldProbeSession)
End Class

<Collection("OldProbeTests")>
Public Class OldProbeSnapshotTests
    Private ReadOnly session As OldProbeSession

    Public Sub New(ByVal session As OldProbeSession)
        Me.session = session
    End Sub

    <Fact>
    Public Sub Snapshot_WritesTheReadingsOfTheNextDataLine()
        Dim snap As String = Path.Combine(session.ExportFolder, Guid.NewGuid().ToString("N") & ".csv")
        session.OnUi(Sub() session.Main.savedSettings.SnapshotFileLocation = snap)
        session.OnUi(Sub() session.Main.TakeaSnapshot.PerformClick())
        ProbeSession.WaitFor(Function() File.Exists(snap) AndAlso File.ReadAllLines(snap).Length = 2, 10)
        Dim row As String = File.ReadAllLines(snap)(1)
        Dim fields() As String = row.Split(","c)
        Dim n As Integer = session.Scrolled().Length
        Assert.True(IsDate(fields(0) & " " & fields(1)), row)
        Assert.All(fields.Skip(2).Take(n), Sub(v) Assert.True(IsNumeric(v), row))
        ' The row must have exactly n + 4 fields, for example 7 when three parameters scroll.
        Assert.Equal(n + 4, fields.Length)
    End Sub
End Class
