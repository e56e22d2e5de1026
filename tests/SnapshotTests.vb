Imports System.Threading

''' <summary>Answers Mono's own file dialog (SaveFileDialog), which the program shows modally.</summary>
Friend Module FileDialogAnswer
    ''' <summary>The first-column texts of a list (call on the UI thread).</summary>
    Friend Function ListTexts(ByVal list As ListView) As String()
        Return list.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray()
    End Function

    ''' <summary>Selects the rows whose first column is one of names, as a user's taps would (UI thread).</summary>
    Friend Sub SelectRows(ByVal list As ListView, ByVal ParamArray names() As String)
        For Each item As ListViewItem In list.Items
            item.Selected = names.Contains(item.Text)
        Next
    End Sub
End Module

''' <summary>Issue 5: snapshots, through the program's own buttons and forms.</summary>
<Collection("SnapshotTests")>
Public Class SnapshotTests
    Private ReadOnly session As ProbeSession

    Public Sub New(ByVal session As ProbeSession)
        Me.session = session
    End Sub

    <Fact>
    Public Sub Snapshot_WithNoSnapshotFileChosen_WritesNothing()
        Dim saved() As String = SaveLocations()
        Dim before() As String = Directory.GetFiles(session.ExportFolder)
        Try
            session.OnUi(Sub() session.Main.savedSettings.SnapshotFileLocation = "")
            session.OnUi(Sub() session.Main.TakeaSnapshot.PerformClick())
            Thread.Sleep(3000)
            Assert.Equal(before, Directory.GetFiles(session.ExportFolder))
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
            SetCapture(True)
            ProbeSession.WaitFor(Function() File.Exists(snap) AndAlso File.ReadAllLines(snap).Length >= 4, 15)
            SetCapture(False)
            Dim count As Integer = File.ReadAllLines(snap).Length
            Thread.Sleep(3000)
            Dim lines() As String = File.ReadAllLines(snap)
            Assert.Equal(count, lines.Length)
            Assert.Equal(ExpectedHeader(), lines(0))
            Assert.All(lines.Skip(1), Sub(l) Assert.Equal(2 + Scrolled().Length, l.Split(","c).Length))
        Finally
            session.OnUi(Sub() session.Main.captureIsOn = False)
            RestoreLocations(saved)
        End Try
    End Sub

    Private Sub SetCapture(ByVal isOn As Boolean)
        session.Post(Sub() session.Main.MenuItem5.PerformClick())
        Dim form As CalriRen.CaptureForm = session.WaitForForm(Of CalriRen.CaptureForm)(10)
        session.OnUi(Sub() If isOn Then form.CaptureOn.Checked = True Else form.CaptureOff.Checked = True)
        session.Post(Sub() form.OK.PerformClick())
        session.WaitUntil(Function() Not form.Visible, 10)
    End Sub

    Private Function Scrolled() As String()
        Return File.ReadAllLines(Path.Combine(session.StateFolder, "scrolled.txt"))
    End Function

    Private Function ExpectedHeader() As String
        Return "Date,Time," & String.Join(",", Scrolled().Select(Function(s) s.Replace("_", " "))) & ",Annotation"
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
