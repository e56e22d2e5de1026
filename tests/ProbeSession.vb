Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' One session for all tests: a socat pty pair, the probe stand-in on one end and the program's
''' default Main form on the other, run on a UI thread of its own. Forms are reached on that thread
''' (default instances are per thread) through OnUi.
''' </summary>
Public Class ProbeSession
    Implements IDisposable

    Public ReadOnly RunFolder As String = Path.Combine(Path.GetTempPath(), "calriren-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly StateFolder As String
    Public ReadOnly ExportFolder As String
    Public Main As CalriRen.Main
    Private socat As Process
    Private probe As Process
    Private uiThread As Thread

    Public Sub New()
        Me.New(Nothing)
    End Sub

    ''' <summary>A session whose probe reports that version; Nothing keeps the example state's.</summary>
    Protected Sub New(ByVal version As String)
        StateFolder = Path.Combine(RunFolder, "state")
        ExportFolder = Path.Combine(RunFolder, "export")
        Directory.CreateDirectory(ExportFolder)
        CopyFolder(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "state"), StateFolder)
        If version IsNot Nothing Then File.AppendAllText(Path.Combine(StateFolder, "info.txt"), "version=" & version & vbLf)
        ' A parameter whose name sits inside a scrolled one's, and a custom one whose name begins one.
        File.AppendAllText(Path.Combine(StateFolder, "params.txt"), "pH,units,PH,-,0.5," & vbLf)
        File.WriteAllText(Path.Combine(StateFolder, "custom.txt"), "Temp,Temp_deg_C*1.8+32" & vbLf)
        Directory.CreateDirectory("/My Documents")
        File.Delete("/My Documents/gps.txt")
        File.WriteAllText("/My Documents/comsettings.txt", RunFolder & "/COM1" & vbCrLf)
        File.WriteAllText("/My Documents/settings.txt", "ScrollInterval=1" & vbLf & "exportFolderLocation=" & ExportFolder & vbLf)
        socat = Process.Start(New ProcessStartInfo("socat", "pty,raw,echo=0,link=" & RunFolder & "/COM1 pty,raw,echo=0,link=" & RunFolder & "/PROBE1") With {.UseShellExecute = False})
        WaitFor(Function() File.Exists(RunFolder & "/PROBE1") And File.Exists(RunFolder & "/COM1"), 10)
        StartProbe()
        StartProgram()
    End Sub

    ''' <summary>Starts the program's default Main form on a new UI thread and waits until it is connected.</summary>
    Public Sub StartProgram()
        Dim ready As New ManualResetEvent(False)
        ' Windows Forms opens its display first, as in the program's own start (EnableVisualStyles).
        ' Made first, Main's font opens and closes an X connection (the display's DPI); as Xvfb's
        ' only client it makes the server reset, Windows Forms' connection right after can be
        ' refused, and its failed type initializer then fails every later Main in the process.
        uiThread = New Thread(Sub()
                                  Application.EnableVisualStyles()
                                  Main = CalriRen.My.MyProject.Forms.Main
                                  AddHandler Main.Shown, Sub() ready.Set()
                                  Application.Run(Main)
                              End Sub)
        uiThread.SetApartmentState(ApartmentState.STA)
        uiThread.IsBackground = True
        uiThread.Start()
        ready.WaitOne(30000)
        WaitUntil(Function() Main.ToolStripStatusLabel1.Text.StartsWith("SS: "), 90)
    End Sub

    ''' <summary>A value of the stand-in's info.txt; Nothing while the stand-in is rewriting it.</summary>
    Public Function ProbeInfo(ByVal key As String) As String
        Try
            For Each line As String In File.ReadAllLines(Path.Combine(StateFolder, "info.txt"))
                If line.StartsWith(key & "=") Then Return line.Substring(key.Length + 1)
            Next
        Catch ex As IOException
        End Try
        Return Nothing
    End Function

    ''' <summary>The stand-in's scrolled parameters, in order.</summary>
    Public Function Scrolled() As String()
        Return File.ReadAllLines(Path.Combine(StateFolder, "scrolled.txt"))
    End Function

    ''' <summary>PDA > Automatic Snapshot..., On or Off, OK.</summary>
    Public Sub SetCapture(ByVal isOn As Boolean)
        Post(Sub() Main.MenuItem5.PerformClick())
        Dim form As CalriRen.CaptureForm = WaitForForm(Of CalriRen.CaptureForm)(10)
        OnUi(Sub()
                 If isOn Then form.CaptureOn.Checked = True Else form.CaptureOff.Checked = True
                 form.OK.PerformClick()
             End Sub)
        WaitUntil(Function() Not form.Visible AndAlso Main.captureIsOn = isOn, 10)
    End Sub

    Public Sub StartProbe()
        probe = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Probe.exe") & """ " & RunFolder & "/PROBE1 " & StateFolder) With {.UseShellExecute = False})
    End Sub

    Public Sub StopProbe()
        probe.Kill()
        probe.WaitForExit()
    End Sub

    ''' <summary>Waits for the UI thread to end after the program's own Exit.</summary>
    Public Sub WaitForExit()
        uiThread.Join(30000)
    End Sub

    ''' <summary>Runs work on the UI thread and returns its result; fails when the UI thread is held up.</summary>
    Public Function OnUi(Of T)(ByVal work As Func(Of T)) As T
        Dim result As IAsyncResult = Main.BeginInvoke(work)
        If Not result.AsyncWaitHandle.WaitOne(30000) Then
            Throw New TimeoutException("The UI thread is held up")
        End If
        Return CType(Main.EndInvoke(result), T)
    End Function

    Public Sub OnUi(ByVal work As Action)
        OnUi(Function()
                 work()
                 Return True
             End Function)
    End Sub

    ''' <summary>Starts work on the UI thread without waiting, for clicks that open a modal dialog.</summary>
    Public Sub Post(ByVal work As Action)
        Main.BeginInvoke(work)
    End Sub

    ''' <summary>Waits until the condition, checked on the UI thread, holds; fails after the timeout.</summary>
    Public Sub WaitUntil(ByVal condition As Func(Of Boolean), ByVal seconds As Integer)
        WaitFor(Function() OnUi(condition), seconds)
    End Sub

    ''' <summary>The open form of that type, on the UI thread, once it is shown.</summary>
    Public Function WaitForForm(Of T As Form)(ByVal seconds As Integer) As T
        Dim found As T = Nothing
        WaitUntil(Function()
                      For Each f As Form In Application.OpenForms
                          If TypeOf f Is T AndAlso f.Visible Then
                              found = CType(f, T)
                              Return True
                          End If
                      Next
                      Return False
                  End Function, seconds)
        Return found
    End Function

    ''' <summary>Answers the open message box with the button of that text and returns its message.</summary>
    Public Function AnswerMessageBox(ByVal buttonText As String, ByVal seconds As Integer) As String
        Dim message As String = ""
        WaitUntil(Function()
                      For Each f As Form In Application.OpenForms
                          If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then
                              message = CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f))
                              For Each c As Control In f.Controls
                                  If TypeOf c Is Button AndAlso c.Text.Replace("&", "") = buttonText Then
                                      CType(c, Button).PerformClick()
                                      Return True
                                  End If
                              Next
                          End If
                      Next
                      Return False
                  End Function, seconds)
        Return message
    End Function

    Public Shared Sub WaitFor(ByVal condition As Func(Of Boolean), ByVal seconds As Integer)
        Dim deadline As DateTime = DateTime.Now.AddSeconds(seconds)
        Do Until condition()
            If DateTime.Now > deadline Then
                Throw New TimeoutException("Condition not met in " & seconds & " s")
            End If
            Thread.Sleep(100)
        Loop
    End Sub

    Private Shared Sub CopyFolder(ByVal source As String, ByVal target As String)
        Directory.CreateDirectory(target)
        For Each f As String In Directory.GetFiles(source)
            File.Copy(f, Path.Combine(target, Path.GetFileName(f)))
        Next
        For Each d As String In Directory.GetDirectories(source)
            CopyFolder(d, Path.Combine(target, Path.GetFileName(d)))
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Forms are listed process-wide: this session's are closed, newest first, so that none is
        ' left for the next session to find.
        Try
            OnUi(Sub()
                     For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) Not x.InvokeRequired).Reverse().ToList()
                         f.Close()
                     Next
                 End Sub)
        Catch ex As Exception
        End Try
        For Each p As Process In New Process() {probe, socat}
            Try
                If Not p.HasExited Then p.Kill()
            Catch ex As Exception
            End Try
        Next
    End Sub
End Class

' Each test class gets a session of its own, one after another, so a dialog left open in one
' class holds up no other.
<CollectionDefinition("ConnectTests")>
Public Class ConnectTestsSession
    Implements ICollectionFixture(Of ProbeSession)
End Class

<CollectionDefinition("DialogTests")>
Public Class DialogTestsSession
    Implements ICollectionFixture(Of ProbeSession)
End Class

<CollectionDefinition("CalibrationTests")>
Public Class CalibrationTestsSession
    Implements ICollectionFixture(Of ProbeSession)
End Class

<CollectionDefinition("SnapshotTests")>
Public Class SnapshotTestsSession
    Implements ICollectionFixture(Of ProbeSession)
End Class

<CollectionDefinition("FileTests")>
Public Class FileTestsSession
    Implements ICollectionFixture(Of ProbeSession)
End Class

<CollectionDefinition("ExitTests")>
Public Class ExitTestsSession
    Implements ICollectionFixture(Of ProbeSession)
End Class

<CollectionDefinition("GpsTests")>
Public Class GpsTestsSession
    Implements ICollectionFixture(Of ProbeSession)
End Class
