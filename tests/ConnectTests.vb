''' <summary>Issue: build, start and connect. The program's own Main form against the probe stand-in.</summary>
<Collection("Probe")>
Public Class ConnectTests
    Private ReadOnly session As ProbeSession

    Public Sub New(ByVal session As ProbeSession)
        Me.session = session
    End Sub

    <Fact>
    Public Sub Connect_ShowsARowPerScrolledParameterWithTheProbesReadings()
        Dim scrolled() As String = File.ReadAllLines(Path.Combine(session.StateFolder, "scrolled.txt"))
        session.WaitUntil(Function() session.Main.ListView1.Items.Count = scrolled.Length + 1, 30)
        session.OnUi(Sub()
                         Assert.Equal("Parameter", session.Main.ListView1.Items(0).Text)
                         For i As Integer = 0 To scrolled.Length - 1
                             Dim row As ListViewItem = session.Main.ListView1.Items(i + 1)
                             Assert.Equal(scrolled(i).Replace("_", " ") & ":", row.Text)
                             Assert.True(IsNumeric(row.SubItems(1).Text))
                             Assert.True(IsNumeric(row.SubItems(2).Text))
                         Next
                     End Sub)
        Assert.StartsWith("SS: ", session.OnUi(Function() session.Main.ToolStripStatusLabel1.Text))
    End Sub
End Class
