' Connects a Windows Mobile form to a probe on a serial port, drives it with text commands, and
' shows its scrolling readings with running averages, snapshots, captures and downloaded files.
' Bytes arrive on a port thread and are posted to the UI thread into ReceivedString. Every 100 ms
' mainTimer_Tick moves them into keepReceivedString and either splits them into CR-ended lines or,
' while receivingFiles is set, gathers one whole file until the line goes quiet. Commands wait in
' commandsToExecute as one pipe-joined string. Handlers write only its head; ExecuteAsyncCommands
' consumes the reply once a prompt arrives, pops the head and writes the next, and comTimeoutTimer
' resends a head left unanswered. initTimeoutTimer walks the configured ports until a version
' reply starts the startup script, and keepAliveTimer pokes a quiet probe and wipes the display
' when nothing comes back.
Option Explicit On
Option Compare binary
Imports System
Imports System.IO.Ports
Imports Microsoft.WindowsMobile.Samples.Location
Imports System.Diagnostics
Imports System.Threading
Imports System.IO
''' <summary>
''' Many fields are Public, so state such as commandsToExecute, stringOfFilesToGet, viewingFiles and
''' viewFileFormShowing can be read and set from outside this file as well as by the handlers here.
''' </summary>
Public Class Main
    Inherits System.Windows.Forms.Form


#Region "Initialized Variables"
    Private ProdVer As String = "0.1.10.5"
    ''' <summary>
    ''' Screen size in pixels, read in Main_Load. Layout and column widths scale from a 240 by 320
    ''' design by these values, so a 480-wide screen doubles every width.
    ''' </summary>
    Public myHeight As Integer
    Public myWidth As Integer
    ''' <summary>
    ''' Set once the one-time layout scaling in Main_Load or the progress-bar placement in
    ''' Main_Paint has run, so neither step repeats on later loads or paints.
    ''' </summary>
    Private Painted As Boolean = False
    ''' <summary>
    ''' Full path the next downloaded file goes to. It is rebuilt from exportFolderLocation and
    ''' savedFileName and keeps its previous value when no export folder is set.
    ''' </summary>
    Private PathName As String = ""
    Private fillUpCnt As Integer
    Private gpsCnt As Integer
    Public myListener As New DefaultTraceListener
    ''' <summary>
    ''' Error levels for HandleError, compared with &gt;=. Any value of 1 or more shows a message
    ''' box and 8 or more also closes the form, so LOGASEVENT and LOGASEXC show a box too.
    ''' </summary>
    Public LOGASQUIT As Integer = 8
    Public LOGASEXC As Integer = 4
    Public LOGASEVENT As Integer = 2
    Public SHOWMSG As Integer = 1
    Public TRACEONLY As Integer = 0
    ''' <summary>
    ''' Field separator of the probe's data lines, and also of the row strings built for the list
    ''' views.
    ''' </summary>
    Public DATADELIMITER As Char = ","
    ''' <summary>
    ''' When True, each connection step in Main_Load and initTimeoutHandler pops a message box
    ''' naming the port it is on.
    ''' </summary>
    Private DebugCOM As Boolean = False
    Private myWriter As StreamWriter
    ''' <summary>
    ''' Space-separated names of files still to download. WriteFile drops the head name after each
    ''' file is saved and requests the next one.
    ''' </summary>
    Public stringOfFilesToGet As String
    ''' <summary>
    ''' Last directory reply seen; the dir branch rebuilds the file lists only when a new reply
    ''' differs from it.
    ''' </summary>
    Public lastdir As String = ""
    ''' <summary>
    ''' Caps the connection error boxes at two per retry round; reset when the user chooses to
    ''' search all ports again.
    ''' </summary>
    Private errorsShown As UShort = 0
    ''' <summary>
    ''' Set on exit so DataReceived stops posting reads to the UI thread while the port is being
    ''' closed.
    ''' </summary>
    Private formIsClosing As Boolean = False
    ''' <summary>
    ''' While True, every displayed data line is also appended to the snapshot file by
    ''' WriteToCaptureFile, and Main_Paint keeps the manual snapshot buttons disabled.
    ''' </summary>
    Public captureIsOn As Boolean = False
    Private threadId As Integer
    ''' <summary>
    ''' Step counter of initTimeoutHandler: 0 opens a port, 10 sends the version query, and anything
    ''' above 12 starts over at 0.
    ''' </summary>
    Private initCnt As Integer
    ''' <summary>
    ''' Buffer length seen on the previous transfer tick; an unchanged length counts as one quiet
    ''' tick.
    ''' </summary>
    Private keepReceivedStringLength As Integer
    Private mantaComPort As String
    ''' <summary>
    ''' Set by the keep-alive timer; the next line-parsing pass in mainTimer_Tick returns early and
    ''' clears it.
    ''' </summary>
    Private sentKeepAlive As Boolean
    ''' <summary>
    ''' Set by one keep-alive tick and cleared by every write, so a keep-alive goes out only after a
    ''' full interval with no writes at all.
    ''' </summary>
    Private needToSendKeepAlive As Boolean
    Private showedViewFile As Boolean
    ''' <summary>
    ''' Transfer ticks in a row without new bytes; once more than 30 have passed, the current file
    ''' is finished.
    ''' </summary>
    Private quietTickCount As Integer
    Private ViewFile1 As ViewFile
    ''' <summary>
    ''' Pending commands as one string joined by '|', head first, for example 'scroll -off|dir'. The
    ''' head is the command whose reply is awaited. The head 'snapshot' is never written; it waits
    ''' for the next #DATA line instead.
    ''' </summary>
    Public commandsToExecute As String = ""
    ''' <summary>
    ''' Lines of the last 'p' reply, or the parameter names checked in the sensor dialog.
    ''' </summary>
    Public params() As String = New String() {"*"}
    ''' <summary>
    ''' Lines of the last 'si' reply.
    ''' </summary>
    Public sensors() As String = New String() {"*"}
    ''' <summary>
    ''' Set when an 'si' reply contains DPTH; nothing in this file sets it back to False.
    ''' </summary>
    Public hasDepthSensor As Boolean = False
    ''' <summary>
    ''' Most recently built calibrate menu entry; each entry built gets its own Click handler wired
    ''' to Calibrate_Click.
    ''' </summary>
    Private WithEvents DropDownItem1 As System.Windows.Forms.MenuItem
    Private WithEvents initTimeoutTimer As System.Windows.Forms.Timer
    Private WithEvents keepAliveTimer As System.Windows.Forms.Timer
    Private WithEvents comTimeoutTimer As System.Windows.Forms.Timer
    Private WithEvents mainTimer As System.Windows.Forms.Timer
    ''' <summary>
    ''' Full passes through the port list, plus errors caught by initTimeoutHandler. Above 4, the
    ''' search pauses and asks the user whether to retry.
    ''' </summary>
    Private portOpenCount As Integer

    ''' <summary>
    ''' Port names from the first line of comsettings.txt, rebuilt on every init tick.
    ''' </summary>
    Private PortsString() As String = New String() {"*"}
    ''' <summary>
    ''' Port being tried. The literal 'nextport' means no port is chosen and the next entry of
    ''' PortsString is to be taken.
    ''' </summary>
    Private currentPort As String = "nextport"
    ''' <summary>
    ''' Working buffer of text not yet parsed. mainTimer_Tick appends ReceivedString to it on every
    ''' tick and removes lines as it handles them.
    ''' </summary>
    Private keepReceivedString As String = ""
    ''' <summary>
    ''' Text of the file being transferred, filled in blocks from keepReceivedString and reset after
    ''' each file.
    ''' </summary>
    Public viewReceivedString As String = ""
    Private versionReply As String = ""
    Private keepInterval As Decimal
    ''' <summary>
    ''' True until the first data line after a parameter change has rebuilt the value-table rows;
    ''' after that, lines only update the cells in place.
    ''' </summary>
    Private parametersChanged As Boolean = True
    Public timeToDisplay As DateTime
    Public loggingInterval As String = "1"
    Private findManta As Boolean
    ''' <summary>
    ''' Chooses whether the pending snapshot opens AnnotateForm before its row is written.
    ''' </summary>
    Private annotateSnapshot As Boolean
    ''' <summary>
    ''' Set when a version or reading only converts after using ',' as the decimal mark.
    ''' </summary>
    Private commaForDecimal As Boolean = False
    ''' <summary>
    ''' Armed at the end of each keep-alive tick and disarmed by every received chunk. Still armed
    ''' at the next tick means the probe sent nothing for a whole interval.
    ''' </summary>
    Private clearScreenTimeout As Boolean = False
    ''' <summary>
    ''' Marks that the display was wiped for silence, so the first data afterwards restores the
    ''' keep-alive period and restarts initialization.
    ''' </summary>
    Private clearedScreenBefore As Boolean = False
    ''' <summary>
    ''' Raw chunks appended on the UI thread by DelegateMethod and drained every 100 ms by
    ''' mainTimer_Tick.
    ''' </summary>
    Private ReceivedString As String = ""
    ''' <summary>
    ''' Header names from the 'hdr' reply, each followed by a comma; prefixed to new snapshot and
    ''' capture files.
    ''' </summary>
    Private headerLine As String = ""
    ''' <summary>
    ''' End of the line being parsed in keepReceivedString, shared across the whole parsing loop of
    ''' mainTimer_Tick.
    ''' </summary>
    Private indexOfNewline As Integer
    ''' <summary>
    ''' Index of the last parameter, not a count: the 'p' branch subtracts one, so For i = 0 To
    ''' numberOfSensorParams visits every parameter once.
    ''' </summary>
    Public numberOfSensorParams As Integer = 0
    ''' <summary>
    ''' Date and time fields of the last data line parsed, for display or snapshot.
    ''' </summary>
    Public mantaDate As String = "00/00/00"
    Public mantaTime As String = "00:00:00"


    ''' <summary>
    ''' Persistent settings; loaded in Main_Load and saved when the form deactivates after
    ''' initialization and on exit.
    ''' </summary>
    Public savedSettings As MantaSettingsFile = New MantaSettingsFile
    ''' <summary>
    ''' Probe port, opened by initTimeoutHandler; its DataReceived event feeds the whole receive
    ''' path.
    ''' </summary>
    Public WithEvents mantaPort As SerialPort = New SerialPort
    Private showedHandleErrorError As Boolean = False
    Private fillAverageWithFirstValue As Integer = 0
    ''' <summary>
    ''' Log file name from the 'log' reply or the logging dialogs; used when building 'log -on -f'
    ''' and 'log -i' commands.
    ''' </summary>
    Public logFileName As String = ""
    ''' <summary>
    ''' File name without folder of the file being downloaded; WriteFile combines it with the export
    ''' folder.
    ''' </summary>
    Public savedFileName As String = ""
    ' Form state 
    Private heightNormal As Integer = 600
    Private widthNormal As Integer = 800
    Private heightVertical As Integer = 380
    Private widthVertical As Integer = 240
    ''' <summary>
    ''' Set by the 'scroll -on' reply at the end of the startup script, and cleared by the silence
    ''' wipe and on exit. It gates scroll commands, settings saves and the deactivate handling.
    ''' </summary>
    Private mantaInitialized As Boolean = False
    ''' <summary>
    ''' Set for probe versions of 2.2 or more. Their data lines carry an extra third field, which
    ''' the display, snapshot and capture code drop.
    ''' </summary>
    Private circStatusIsPresent As Boolean = False
    Private loggingIsOn As Boolean = False
    Private circulatorIsOn As Boolean = False
    ''' <summary>
    ''' Flags for the open dialogs. They route incoming lines in mainTimer_Tick and decide what
    ''' Main_Deactivate and the keep-alive timer do.
    ''' </summary>
    Private fileFormShowing As Boolean = False
    Public viewFileFormShowing As Boolean = False
    Private newMantaLogFormShowing As Boolean = False
    Public sensorInfoFormShowing As Boolean = False
    Private commandPromptShowing As Boolean = False
    Private calibrationFormShowing As Boolean = False
    Private customParamFormShowing As Boolean = False
    Private gpsActive As Boolean = False
    Private bpFormShowing As Boolean = False
    ''' <summary>
    ''' Set by every paint; selects the parameter/value/average table over the single-row view.
    ''' </summary>
    Private displayIsVertical As Boolean = False
    Private displayIsChanged As Boolean = False

    Private myThread As Thread
    ''' <summary>
    ''' While True, mainTimer_Tick gathers bytes as one file transfer instead of parsing lines.
    ''' viewingFiles sends the result to a viewer instead of to disk.
    ''' </summary>
    Public receivingFiles As Boolean = False
    Public viewingFiles As Boolean = False
    ''' <summary>
    ''' GPS device from the Windows Mobile location sample library; created again in Main_Load.
    ''' </summary>
    Dim gps As New Gps

    ''' <summary>
    ''' Parameterless delegate used to marshal DelegateMethod onto the UI thread.
    ''' </summary>
    Public Delegate Sub MyDelegate()

#End Region

#Region "Start-Up Functions"
    ''' <summary>
    ''' Creates the four timers with their intervals but starts none of them. Main_Load starts
    ''' initTimeoutTimer, and the others follow from its steps and from the version reply.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Me.initTimeoutTimer = New System.Windows.Forms.Timer
        Me.initTimeoutTimer.Interval = 1000

        Me.comTimeoutTimer = New System.Windows.Forms.Timer
        ' Two seconds without a write before the head command is written again.
        Me.comTimeoutTimer.Interval = 2000

        Me.keepAliveTimer = New System.Windows.Forms.Timer
        ' Default keep-alive period in ms; Main_Load replaces it using ScrollInterval.
        Me.keepAliveTimer.Interval = 10000

        Me.mainTimer = New System.Windows.Forms.Timer
        ' Parsing pass every 100 ms; transfer quiet time is counted in these ticks.
        Me.mainTimer.Interval = 100

    End Sub

    ''' <summary>
    ''' Runs when a dialog takes focus. If a file, log, BP or custom-parameter dialog is flagged and
    ''' no command is pending, scrolling is stopped so its data lines do not mix with replies, and
    ''' file dialogs also get a listing queued.
    ''' </summary>
    Private Sub Main_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate

        Try
            If ((mantaInitialized = True) And (Not (calibrationFormShowing = True))) And (fileFormShowing Or newMantaLogFormShowing Or bpFormShowing Or calibrationFormShowing Or customParamFormShowing) And (commandsToExecute.Length = 0) Then
                commandsToExecute = "scroll -off"
                If fileFormShowing Or newMantaLogFormShowing Then
                    commandsToExecute += "|dir"
                End If
                ' Only the head is written here; a queued dir follows from ExecuteAsyncCommands
                ' once the scroll -off reply arrives.
                SendSerialData("scroll -off")
            End If

            If mantaInitialized Then
                savedSettings.SaveSettings()
            End If

        Catch ex As Exception
            HandleError(Me.Name, ex, LOGASEXC)

        End Try


    End Sub

    ''' <summary>
    ''' Loads settings, sets the keep-alive period, resets the connection state, starts the port
    ''' search and scales the layout to the screen.
    ''' </summary>
    Private Sub Main_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim tempControl As Control
        Dim t As Control
        Dim temp As ListView
        Dim column As ColumnHeader
        Try
            myHeight = Screen.PrimaryScreen.Bounds.Height
            myWidth = Screen.PrimaryScreen.Bounds.Width

            gps = New Gps
            savedSettings.LoadSettings()
            ' Keep-alive waits two scroll intervals, in ms: ScrollInterval 15 gives 30000. Any
            ' value up to 10 uses 10000.
            If savedSettings.ScrollInterval > 10 Then
                keepAliveTimer.Interval = savedSettings.ScrollInterval * 2000
            Else
                keepAliveTimer.Interval = 10000
            End If
            initCnt = 0
            ToolStripProgressBar1.Visible = True
            ' Twenty steps. UpdateToolStripProgressBar adds one per init tick and per startup
            ' reply, and only until the probe is initialized.
            ToolStripProgressBar1.Maximum = 20
            captureIsOn = False
            circulatorIsOn = False
            loggingIsOn = False
            sentKeepAlive = False
            needToSendKeepAlive = False
            portOpenCount = 0
            ReceivedString = ""

            Thread.Sleep(500)


            ' Starts the port search; its first step runs one second later.
            initTimeoutTimer.Enabled = True
            If DebugCOM = True Then
                MessageBox.Show("Program Loaded")
            End If

            ' Controls are laid out for 240 by 320. Each position and size, one level of child
            ' controls, and ListView1's column widths scale by width/240 and height/320: at 480 by
            ' 640, a control at Left 10, Top 30 moves to 20, 60. Screens 800 pixels high skip
            ' scaling.
            If (Not (Painted) And (Not (myHeight = 800))) Then

                For Each tempControl In Controls
                    tempControl.Left = CInt(tempControl.Left * myWidth / 240)
                    tempControl.Top = CInt(tempControl.Top * myHeight / 320)
                    tempControl.Height = CInt(tempControl.Height * myHeight / 320)
                    tempControl.Width = CInt(tempControl.Width * myWidth / 240)
                    For Each t In tempControl.Controls
                        t.Left = CInt(t.Left * myWidth / 240)
                        t.Top = CInt(t.Top * myHeight / 320)
                        t.Height = CInt(t.Height * myHeight / 320)
                        t.Width = CInt(t.Width * myWidth / 240)
                    Next

                    If tempControl.Name = "ListView1" Then
                        temp = CType(tempControl, ListView)
                        For Each column In temp.Columns
                            column.Width = CInt(column.Width * myWidth / 240)
                        Next
                    End If
                Next

                Painted = True
                Refresh()
            ElseIf myHeight = 800 Then
                ' On an 800-high screen the list grows and the bar moves down by 60 * 800 / 320 =
                ' 150 pixels.
                ListView1.Height = ListView1.Height + (60 * (myHeight / 320))
                ToolStripProgressBar1.Top = ToolStripProgressBar1.Top + (60 * (myHeight / 320))
                Painted = True
                Refresh()
            End If
        Catch ex As Exception
            HandleError(Me.Name, ex, LOGASEVENT)

        End Try
    End Sub

    ''' <summary>
    ''' Shows the connection state in the status bar on each repaint. initTimeoutHandler and the
    ''' scroll -on branch call Invalidate so the text follows their progress.
    ''' </summary>
    Private Sub Main_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Try
            If Not (Painted) Then
                ToolStripProgressBar1.Top = Screen.PrimaryScreen.Bounds.Height - 30
                Painted = True
            End If
            If mantaPort.IsOpen And mantaInitialized Then

                ' During automatic capture the manual snapshot buttons are off. Otherwise they are
                ' enabled here, which also brings them back after a snapshot click that queued
                ' nothing.
                If captureIsOn Then
                    TakeaSnapshot.Enabled = False
                    TakeaSnapshotWithAnnotate.Enabled = False
                    ToolStripStatusLabel1.Text = ("AutoSS: " & savedSettings.SnapshotFileLocation)
                Else
                    TakeaSnapshot.Enabled = True
                    TakeaSnapshotWithAnnotate.Enabled = True
                    ToolStripStatusLabel1.Text = ("SS: " & savedSettings.SnapshotFileLocation)
                End If
                ToolStripProgressBar1.Visible = False

            ElseIf mantaPort.IsOpen Then
                ToolStripStatusLabel1.Text = ("Manta Initializing on " & currentPort)

            Else
                If currentPort <> "nextport" Then
                    ToolStripStatusLabel1.Text = ("Manta Not Connected, trying " & currentPort)
                Else
                    ToolStripStatusLabel1.Text = ("Manta Not Connected")
                End If
            End If

            ' Set on every paint, so only data lines parsed before the first paint go to the
            ' single-row view.
            displayIsVertical = True
        Catch ex As Exception
            HandleError(Me.Name, ex, LOGASEXC)

        End Try

    End Sub
#End Region

#Region "Open and Close Ports"

    ''' <summary>
    ''' Opens the GPS device and returns whether it ended up open. Errors are logged through
    ''' HandleError and give False.
    ''' </summary>
    Private Function OpenGPSPort() As Boolean
        Try
            gps.Open()
            If gps.Opened Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            HandleError("OpenGPSPort()", ex, LOGASEVENT)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Closes the GPS device if open. An error is shown only while fewer than two connection errors
    ''' have been shown.
    ''' </summary>
    Private Sub CloseGPSPort()
        Try
            If gps.Opened = True Then
                gps.Close()
            End If
        Catch ex As Exception
            If errorsShown < 2 Then
                MessageBox.Show(ex.Message)
            End If
        End Try
    End Sub

#End Region

#Region "Timeout Handlers"

    ''' <summary>
    ''' One-shot resend: the timer stops itself and, unless a transfer is running, writes the head
    ''' of the queue again. SendSerialData restarts the timer, so the head is rewritten every two
    ''' seconds until a reply pops it.
    ''' </summary>
    Private Sub comTimeoutHandler(ByVal sender As Object, ByVal e As System.EventArgs) Handles comTimeoutTimer.Tick
        comTimeoutTimer.Enabled = False
        If (Not receivingFiles) Then
            If ((commandsToExecute.Length > 0) And mantaPort.IsOpen()) Then
                If commandsToExecute.IndexOf("|") <> -1 Then
                    ' Only the text before the first '|' is the head.
                    SendSerialData(commandsToExecute.Substring(0, commandsToExecute.IndexOf("|")))
                ElseIf commandsToExecute.Length > 0 Then
                    SendSerialData(commandsToExecute)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each tick first checks for silence. clearScreenTimeout was armed by the previous tick and is
    ''' cleared by any received data. If it is still set, readings are starred out, initialization
    ''' is undone and the tick shortens to one second. When data returns and no transfer,
    ''' calibration or BP dialog is busy, the normal period comes back and initTimeoutTimer restarts
    ''' to query the version again. Then a keep-alive is sent or scheduled.
    ''' </summary>
    Private Sub keepAliveTimerHandler(ByVal sender As Object, ByVal e As System.EventArgs) Handles keepAliveTimer.Tick
        Try
            If clearScreenTimeout Then
                clearedScreenBefore = True
                keepAliveTimer.Interval = 1000
                ' Row 0 is the header row, so starring starts at row 1 and covers the value and
                ' average cells.
                For i As Integer = 1 To ListView1.Items.Count - 1
                    ListView1.Items.Item(i).SubItems(1).Text = ("***")
                    ListView1.Items.Item(i).SubItems(2).Text = ("***")
                Next

                mantaInitialized = False
                ' Clearing versionString keeps initTimeoutHandler running once restarted, since it
                ' stops only when a version has been set.
                VersionForm.versionString = ""
                ToolStripProgressBar1.Visible = True
                ToolStripProgressBar1.Value = 0
                parametersChanged = True
            ElseIf ((Not clearScreenTimeout) And clearedScreenBefore) And (Not receivingFiles) And (Not fileFormShowing) And (Not calibrationFormShowing) And (Not SetBP.Visible) Then
                clearedScreenBefore = False
                If savedSettings.ScrollInterval > 10 Then
                    keepAliveTimer.Interval = savedSettings.ScrollInterval * 2000
                Else
                    keepAliveTimer.Interval = 10000
                End If
                initTimeoutTimer.Enabled = True
                parametersChanged = True

            End If
            ' Two ticks form a cycle. The first sets needToSendKeepAlive; if no write clears it
            ' before the next tick, that tick sends.
            If needToSendKeepAlive Then
                If (mantaPort.IsOpen) And ((commandsToExecute.Length = 0) Or commandsToExecute = "snapshot") Then
                    ' While a transfer, calibration or BP dialog is active the keep-alive is the
                    ' text KEEPALIVE. Otherwise it is ENTER, which SendSerialData turns into a
                    ' bare CR LF.
                    If calibrationFormShowing Or receivingFiles Or SetBP.Visible Then
                        SendSerialData("KEEPALIVE")
                    Else
                        SendSerialData("ENTER")
                    End If
                    sentKeepAlive = True
                    needToSendKeepAlive = False
                Else
                    ' Both branches set sentKeepAlive, so the next parsing pass is skipped whether
                    ' or not anything was written.
                    sentKeepAlive = True
                    needToSendKeepAlive = False

                End If
                keepAliveTimer.Enabled = True
            Else
                needToSendKeepAlive = True

            End If
            ' Arms the silence check for the next tick unless a calibration, file or viewer dialog
            ' is open, so those dialogs never set off the display wipe.
            If Not calibrationFormShowing And Not (fileFormShowing) And Not viewFileFormShowing Then
                clearScreenTimeout = True
            End If
        Catch ex As Exception
            ' Any failure drops the current port, so the next init step picks a port again.
            currentPort = "nextport"
            MessageBox.Show(ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' One step of the connection state machine per second, keyed by initCnt. Step 0 closes any
    ''' open port and opens the next candidate, step 10 sends 'ver', steps above 12 reset to 0, and
    ''' the rest advance the progress bar. A port opened at second T gets 'ver' at T+10 and is
    ''' replaced at T+14. The timer stops once VersionForm.versionString has been set by the version
    ''' reply.
    ''' </summary>
    Private Sub initTimeoutHandler(ByVal sender As Object, ByVal e As System.EventArgs) Handles initTimeoutTimer.Tick
        Dim portList As String
        Dim port As String
        Try
            portList = ""
            ' check to see if comsettings.txt exists, if so read it (this will overwrite last_used data)
            If File.Exists("\My Documents\comsettings.txt") Then

                ' Only the first line counts. 'COM4,COM6,' followed by more lines keeps
                ' 'COM4,COM6,', the trailing comma is trimmed, and the split gives COM4 and COM6.
                ' Without the file, COM1 alone is tried.
                portList = GetFileContents("\My Documents\comsettings.txt")
                portList = portList.Split(Chr(13))(0)
            Else
                ' No, set default value
                portList = "COM1"
            End If

            If PortsString.Length > 0 Then
                Array.Clear(PortsString, 0, PortsString.Length)
            End If
            If portList.Length > 0 Then
                portList = portList.Trim(",")
                PortsString = Split(portList, ",")
            End If
            If DebugCOM Then
                MessageBox.Show("Trying ports")
            End If

            Select Case initCnt

                Case 0
                    If mantaPort.IsOpen Then
                        mantaPort.Close()
                    End If
                    ' Moves to the entry after currentPort. Passing currentPort turns it into
                    ' 'nextport' and the following entry is taken. With COM4,COM6 and currentPort
                    ' COM4 this picks COM6. From COM6 it runs off the end and stays 'nextport',
                    ' and from 'nextport' it takes the first entry.
                    For Each port In PortsString
                        If currentPort = port Then
                            currentPort = "nextport"
                        ElseIf currentPort = "nextport" Then
                            currentPort = port
                            Exit For
                        End If
                    Next
                    ' Running off the end counts as one full pass. After more than four passes the
                    ' search stops and asks whether to start again from the first port.
                    If currentPort = "nextport" And portOpenCount > 4 Then
                        portOpenCount = 0
                        initTimeoutTimer.Enabled = False
                        CustomMessageBox.Line1 = "Could not find Manta,"
                        CustomMessageBox.Line2 = "try all ports again?"
                        CustomMessageBox.autoClose = False
                        If CustomMessageBox.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            Me.Show()
                            errorsShown = 0
                            initTimeoutTimer.Enabled = True
                            For Each port In PortsString
                                currentPort = port
                                Exit For
                            Next
                        Else
                            ' Declining leaves initTimeoutTimer stopped, so the search ends until
                            ' something restarts it.
                            Exit Sub
                        End If
                    ElseIf currentPort = "nextport" Then
                        ' Wraps to the first entry and counts the pass.
                        portOpenCount = portOpenCount + 1
                        For Each port In PortsString
                            currentPort = port
                            Exit For
                        Next
                    End If
                    If DebugCOM = True Then
                        MessageBox.Show("Trying port " + currentPort)
                    End If

                    ' Entries without 'COM' open nothing. initCnt stays 0, so the next tick moves
                    ' on to the following entry.
                    If currentPort.IndexOf("COM") <> -1 Then

                        Try

                            With mantaPort
                                .PortName = currentPort
                                ' 19200 baud, 8 data bits, no parity, one stop bit, DTR raised.
                                .BaudRate = 19200
                                .DataBits = 8
                                .Parity = Parity.None
                                .StopBits = StopBits.One
                                .DtrEnable = True
                                .Open()
                            End With
                            If DebugCOM = True Then
                                MessageBox.Show("Opened port " + currentPort)
                            End If


                        Catch axe As ArgumentException
                            ' A bad name or missing device sets currentPort to 'nextport', so the
                            ' next step 0 starts again from the first entry. initCnt still
                            ' advances, so that step comes only after the reset past 12.
                            currentPort = ("nextport")
                        Catch fnfe As IO.FileNotFoundException
                            currentPort = ("nextport")
                        Catch ioe As IO.IOException
                            ' An I/O failure keeps currentPort, so the next step 0 moves on to the
                            ' following entry. The label lists what the user can check.
                            Notify.SetLabel("Cannot open " + currentPort + "." + vbCrLf + _
                            "1) Move closer to the Bluetooth device." + vbCrLf + _
                            "2) Make sure only one copy of Amphibian is running." + vbCrLf + _
                            "3) Make sure the COM port is set correctly in \My Documents\comsettings.txt.")
                        Catch exc As Exception
                            HandleError(exc.Message, exc, TRACEONLY)
                        End Try
                        ' Repaint so the status label names the port being tried.
                        Me.Invalidate()


                        initCnt = initCnt + 1
                    End If

                ' Select Case takes the first match, so 13 and up reset before Case Else can count
                ' further. 10 is tested separately because it is not above 12.
                Case Is > 12
                    ToolStripProgressBar1.Value = 0
                    initCnt = 0
                Case 10
                    initCnt = initCnt + 1
                    If mantaPort.IsOpen Then
                        ' 'ver' is made the head and written directly. comTimeoutTimer then
                        ' rewrites it every two seconds until a reply carrying the version marker
                        ' is handled.
                        commandsToExecute = "ver"
                        mantaPort.Write("ver" + vbCrLf)
                        comTimeoutTimer.Enabled = True

                    End If
                Case Else
                    UpdateToolStripProgressBar()
                    initCnt = initCnt + 1
            End Select

            If DebugCOM = True Then
                MessageBox.Show("Waiting for reply from " + currentPort)
            End If

            ' mainTimer runs whenever the port is open, so version replies are parsed during the
            ' search.
            If mantaPort.IsOpen() Then
                mainTimer.Enabled = True
                If VersionForm.versionString <> "" Then
                    initTimeoutTimer.Enabled = False
                End If
            Else
                ToolStripStatusLabel1.Text = "Failed to open " + currentPort
            End If
        Catch e1 As Exception
            ' Errors count toward the pass limit, and only the first two are shown. errorsShown
            ' is reset when the user chooses to retry.
            currentPort = "nextport"
            portOpenCount = portOpenCount + 1
            If errorsShown < 2 Then
                errorsShown = CUShort(errorsShown + 1)
                MessageBox.Show(e1.Message)

            End If

        End Try
    End Sub

#End Region

#Region "Com Port Functions"
    ''' <summary>
    ''' Writes a command to the probe followed by CR LF. Every write clears needToSendKeepAlive, so
    ''' a keep-alive goes out only after a quiet period. Every write also restarts comTimeoutTimer,
    ''' so a head of the queue left unanswered for its whole interval is sent again.
    ''' </summary>
    Public Sub SendSerialData(ByVal data As String)
        ' Writes in pieces of at most 512 characters, each followed by CR LF: 1100 characters go
        ' out as 512, 512 and 76.
        Dim maxWriteLength As Integer
        Dim remainingData As String

        Try
            ' Maximum 512 bytes per write
            maxWriteLength = 512
            If data.Length = 0 Then
                Exit Sub
            End If
            Do
                If data.Length = 0 Then
                    Exit Sub
                End If
                ' Any piece containing 'snapshot' ends the call unwritten. That queue entry is
                ' served by waiting for the next #DATA line in mainTimer_Tick.
                If data.IndexOf("snapshot") <> -1 Then
                    Exit Sub
                End If
                remainingData = ""
                If data.Length > maxWriteLength Then
                    remainingData = data.Substring(maxWriteLength)
                    data = data.Substring(0, maxWriteLength)
                End If
                ' Write the serial data
                If mantaPort.IsOpen Then
                    needToSendKeepAlive = False
                    ' Special words: anything containing ENTER sends only CR LF, and anything
                    ' containing 'rogram' or 'ROGRAM' sends CR LF and closes the form.
                    If data.IndexOf("ENTER") <> -1 Then
                        mantaPort.Write(vbCrLf)
                    ElseIf data.IndexOf("rogram") <> -1 Then
                        mantaPort.Write(vbCrLf)
                        Me.Close()
                    ElseIf data.IndexOf("ROGRAM") <> -1 Then
                        mantaPort.Write(vbCrLf)
                        Me.Close()
                    Else
                        mantaPort.Write(data + vbCrLf)
                    End If
                    ' Disabling then enabling restarts the one-shot resend countdown from two
                    ' seconds.
                    comTimeoutTimer.Enabled = False
                    comTimeoutTimer.Enabled = True

                Else
                    ' With no open port the text is only traced, and the resend timer is left as
                    ' it is.
                    myListener.WriteLine("Cannot write: " + data + ".  No port open.")
                End If
                data = remainingData
            Loop While remainingData.Length > 0
        Catch exc As Exception
            HandleError(Me.Name, exc, TRACEONLY)

        End Try
    End Sub

    ''' <summary>
    ''' Raised on a port thread. BeginInvoke hands the read to the UI thread, so ReceivedString is
    ''' only touched there. Once exit has started, formIsClosing stops new posts.
    ''' </summary>
    Private Sub DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles mantaPort.DataReceived
        Try
            If formIsClosing = False Then
                ListView1.BeginInvoke(New MyDelegate(AddressOf DelegateMethod))
            End If

        Catch exc As Threading.ThreadAbortException
            ' A thread abort is swallowed without logging.
            exc = Nothing
        Catch exc As Exception
            HandleError(Me.Name, exc, LOGASEVENT)
        End Try
    End Sub


#End Region

#Region "Set and Display File Contents"

    ''' <summary>
    ''' Begins downloading the first name in stringOfFilesToGet. When saving to disk the user picks
    ''' the target in SaveFileDialog1, which also sets the export folder. When viewing, no file is
    ''' chosen. Both paths reset the transfer counters and send 'getfile' for the first name.
    ''' mainTimer_Tick then gathers the bytes, and WriteFile or ViewTheFile takes over when the line
    ''' goes quiet.
    ''' </summary>
    Public Sub StartReceivingData()
        If stringOfFilesToGet.IndexOf(" ") <> -1 Then
            savedFileName = stringOfFilesToGet.Substring(0, stringOfFilesToGet.IndexOf(" "))
        Else
            savedFileName = stringOfFilesToGet
        End If

        If viewingFiles = False Then
            SaveFileDialog1.Filter = "CSV Files (*.csv)|*.csv|All files (*.*)|*.*"

            ' A name without '.csv' opens the dialog with just '.csv' as the proposed file name.
            If savedFileName.IndexOf(".csv") < 0 Then
                SaveFileDialog1.FileName = ".csv"
            End If
            SaveFileDialog1.FilterIndex = 0
            ' Cancel drops the whole list and ends the transfer. The transfer's quiet ticks are
            ' counted only once the name is chosen.
            receivingFiles = False
            If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                stringOfFilesToGet = ""
                HandleError("StartReceivingData", New System.Exception("SaveFileDialog Canceled."), TRACEONLY)
                receivingFiles = False
                Exit Sub
            End If
            receivingFiles = True
            ' Splits the chosen path at its last slash: '\My Documents\out.csv' gives
            ' savedFileName 'out.csv' and export folder '\My Documents'.
            If SaveFileDialog1.FileName.LastIndexOfAny("\/".ToCharArray()) <> -1 Then
                savedFileName = SaveFileDialog1.FileName.Substring((SaveFileDialog1.FileName.LastIndexOfAny("\/".ToCharArray()) + 1))
            Else
                savedFileName = SaveFileDialog1.FileName
            End If
            savedSettings.exportFolderLocation = SaveFileDialog1.FileName.Substring(0, SaveFileDialog1.FileName.LastIndexOfAny("\/".ToCharArray()))
        End If
        If ((Not (savedSettings.exportFolderLocation = Nothing)) AndAlso (savedSettings.exportFolderLocation.Length > 0)) Then
            PathName = (savedSettings.exportFolderLocation + ("\" + savedFileName))
        End If
        ' WriteFile appends, so an old file with the same name is deleted first to keep its
        ' contents out of the new download.
        If File.Exists(PathName) And Not viewingFiles Then
            File.Delete(PathName)
        End If
        showedViewFile = False
        quietTickCount = 0
        ' When viewing, the getfile is also made the queue head. When saving, it is written
        ' without touching the queue.
        If viewingFiles Then
            If stringOfFilesToGet.IndexOf(" ") <> -1 Then
                commandsToExecute = ("getfile " + stringOfFilesToGet.Substring(0, stringOfFilesToGet.IndexOf(" ")))
            Else
                commandsToExecute = ("getfile " + stringOfFilesToGet)
            End If

            SendSerialData(commandsToExecute)
        Else
            If stringOfFilesToGet.IndexOf(" ") <> -1 Then
                SendSerialData("getfile " + stringOfFilesToGet.Substring(0, stringOfFilesToGet.IndexOf(" ")))
            Else
                SendSerialData("getfile " + stringOfFilesToGet)
            End If
        End If
    End Sub


#End Region

#Region "Receive and Transmit Serial Data"

    ''' <summary>
    ''' Runs on the UI thread through BeginInvoke. It appends whatever the port holds to
    ''' ReceivedString and disarms the keep-alive silence check.
    ''' </summary>
    Public Sub DelegateMethod()
        Try
            clearScreenTimeout = False

            ReceivedString += (mantaPort.ReadExisting)

        Catch ex As IO.FileNotFoundException
            HandleError(Me.Name, ex, TRACEONLY)

        Catch ex As TimeoutException
            ex = Nothing

        Catch ex As Exception
            HandleError(Me.Name, ex, TRACEONLY)

        End Try

    End Sub

    ''' <summary>
    ''' Reads a whole text file. On any failure it returns an empty string and puts the message in
    ''' ErrInfo.
    ''' </summary>
    Public Function GetFileContents(ByVal FullPath As String, Optional ByRef ErrInfo As String = "") As String

        Dim strContents As String
        Dim objReader As StreamReader
        Try


            objReader = New StreamReader(FullPath)
            strContents = objReader.ReadToEnd()
            objReader.Close()
            Return strContents
        Catch Ex As Exception
            ErrInfo = Ex.Message
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Adds one step until the bar is full, and only before initialization finishes.
    ''' </summary>
    Private Sub UpdateToolStripProgressBar()
        If (Not mantaInitialized) And (ToolStripProgressBar1.Value < ToolStripProgressBar1.Maximum) Then
            ToolStripProgressBar1.Value += 1
        End If
    End Sub

    ''' <summary>
    ''' Handles the reply to the head of commandsToExecute. The head is lowercased and matched in
    ''' order. Most branches check the reply, update state or other forms, and drop the head. A
    ''' branch that leaves the head in place waits for a fuller reply or for comTimeoutTimer to
    ''' resend it. Afterwards the new head, if any, is written, so each reply drives the next
    ''' command.
    ''' </summary>
    Private Sub ExecuteAsyncCommands(ByVal responseFromLastCommand As String)

        Dim currentCommand As String = ""
        Dim dataArray() As String
        Dim dataStr As String
        Try
            If commandsToExecute.Length > 0 Then
                If commandsToExecute.IndexOf("|") <> -1 Then
                    currentCommand = commandsToExecute.Substring(0, commandsToExecute.IndexOf("|"))
                Else
                    currentCommand = commandsToExecute
                End If
                currentCommand = currentCommand.ToLower
                dataStr = ""
                ' First reply line up to CR, split on commas. Some branches accept the reply only
                ' if this line has a given number of fields.
                If (responseFromLastCommand.Length > 0) And (Not (responseFromLastCommand.IndexOf(Chr(13)) = -1)) Then
                    dataStr = responseFromLastCommand.Substring(0, responseFromLastCommand.IndexOf(Chr(13)))
                End If
                dataArray = dataStr.Split(DATADELIMITER)
                ' Line feeds are removed but CRs stay, so splitting on CR below yields one entry
                ' per line.
                responseFromLastCommand = responseFromLastCommand.Replace(Chr(10), "")
                ' Select Case True takes the first true case, so order matters: 'delcustom' is
                ' tested before 'custom', which would also match 'delcustomparam'.
                Select Case True
                    Case currentCommand.IndexOf("circ") = 0
                        Try
                            ' A reply without ERR confirms the switch, and whether the head
                            ' contains 'on' says which way it went.
                            If responseFromLastCommand.IndexOf("ERR") = -1 Then
                                If currentCommand.IndexOf("on") <> -1 Then
                                    TurnCirculatorOn.Text = "Circ ON"
                                    circulatorIsOn = True

                                Else
                                    TurnCirculatorOn.Text = "Circ OFF"
                                    circulatorIsOn = False
                                End If

                            End If
                            If commandsToExecute.IndexOf("|") <> -1 Then
                                commandsToExecute = commandsToExecute.Substring(commandsToExecute.IndexOf("|") + 1)
                            Else
                                commandsToExecute = ""
                            End If
                        Catch e As Exception
                            HandleError("circ", e, TRACEONLY)
                        End Try
                    ' These replies are not inspected; the head is just dropped.
                    Case currentCommand.IndexOf("date") = 0, currentCommand.StartsWith("setwipe")
                        Try
                            If commandsToExecute.IndexOf("|") <> -1 Then
                                commandsToExecute = commandsToExecute.Substring(commandsToExecute.IndexOf("|") + 1)
                            Else
                                commandsToExecute = ""
                            End If
                        Catch e As Exception
                            HandleError("date", e, TRACEONLY)
                        End Try
                        '*****************************************************
                    Case currentCommand.IndexOf("time") = 0
                        Try
                            If commandsToExecute.IndexOf("|") <> -1 Then
                                commandsToExecute = commandsToExecute.Substring(commandsToExecute.IndexOf("|") + 1)
                            Else
                                commandsToExecute = ""
                            End If
                        Catch e As Exception
                            HandleError("time", e, TRACEONLY)
                        End Try
                        '*****************************************************
                    Case currentCommand.IndexOf("sn") = 0
                        Try
                            keepReceivedString = ""
                            ' Takes the 8 characters after 'SN: '. If the marker is missing,
                            ' IndexOf gives -1 and the slice starts at character 3 of the reply. A
                            ' reply too short for 8 characters throws, which leaves the head for a
                            ' resend.
                            VersionForm.serialNumberString = responseFromLastCommand.Substring((responseFromLastCommand.IndexOf("SN: ") + "SN: ".Length), 8)
                            If commandsToExecute.IndexOf("|") <> -1 Then
                                commandsToExecute = commandsToExecute.Substring(commandsToExecute.IndexOf("|") + 1)
                            Else
                                commandsToExecute = ""
                            End If

                        Catch e As Exception
                            HandleError("sn", e, TRACEONLY)

                        End Try
                        '*****************************************************
                    Case currentCommand = "ver"
                        Try
                            keepReceivedString = ""
                            ' A reply without the version marker leaves 'ver' as head, and Exit
                            ' Sub skips the send, so comTimeoutTimer writes it again.
                            If responseFromLastCommand.IndexOf("ureka V") <> -1 Then

                                ' The four characters after the marker are the version, such as
                                ' '2.31'. Below 2.2, data lines have no circ status field.
                                Dim version As String = responseFromLastCommand.Substring((responseFromLastCommand.IndexOf("ureka V") + "ureka V".Length), 4)
                                Try
                                    ' A version reply ends the search: the init timer stops and
                                    ' the keep-alive and parsing timers run.
                                    initTimeoutTimer.Enabled = False
                                    keepAliveTimer.Enabled = True
                                    mainTimer.Enabled = True
                                    VersionForm.versionString = version
                                    If Convert.ToDecimal(version) < 2.2 Then
                                        circStatusIsPresent = False
                                    Else
                                        circStatusIsPresent = True
                                    End If
                                Catch exc As Exception
                                    Try
                                        circStatusIsPresent = False
                                        commaForDecimal = True
                                    Catch ne As Exception
                                        HandleError(ne.Message, ne, TRACEONLY)
                                        commaForDecimal = True
                                        circStatusIsPresent = True
                                    End Try
                                End Try

                                versionReply = responseFromLastCommand


                                ' Startup script. Its final 'scroll -on' reply marks the probe
                                ' initialized. It replaces the queue, and the send at the end of
                                ' this method writes its head.
                                commandsToExecute = "scroll -off|log -echooff|gui -on|sn|dir|p -l|si|p|hdr|scroll -on -t " + savedSettings.ScrollInterval.ToString()
                                ' Ticks each scroll menu entry whose text contains the current
                                ' interval. With interval 1, an entry containing '10' is ticked
                                ' too.
                                For Each x As MenuItem In ScrollIntervalToolStripMenuItem.MenuItems

                                    If x.Text.IndexOf(savedSettings.ScrollInterval.ToString()) <> -1 Then
                                        x.Checked = True
                                    Else
                                        x.Checked = False
                                    End If

                                Next


                            Else

                                Exit Sub

                            End If
                        Catch e As Exception
                            HandleError("ver", e, TRACEONLY)
                        End Try

                        '*****************************************************
                    Case currentCommand = "hdr"
                        Try
                            ' Reads the whole accumulated buffer rather than the LF-stripped
                            ' argument.
                            Dim resp As String = keepReceivedString
                            resp = resp.Trim()
                            If resp.IndexOf(Chr(13)) <> -1 Then
                                ' Skips the first line and takes the second as the comma-separated
                                ' header.
                                resp = resp.Substring(resp.IndexOf(Chr(13)) + 1)
                                If resp.IndexOf(Chr(13)) <> -1 Then
                                    Dim paramString As String = resp.Substring(0, resp.IndexOf(Chr(13)))

                                    resp = resp.Substring(resp.IndexOf(Chr(13)) + 1)
                                    ' Clear removes the columns as well as the items, so the three
                                    ' columns are rebuilt below and the rows by the next data line.
                                    ListView1.Clear()
                                    parametersChanged = True
                                    ' Names are trimmed and '_' becomes ' ', each followed by a
                                    ' comma: ' Temp_C, pH' gives 'Temp C,pH,'.
                                    Dim tokens() As String = paramString.Split(",")

                                    Dim t As Integer = 0

                                    headerLine = ""
                                    While t < tokens.Length
                                        tokens(t) = tokens(t).Trim()
                                        tokens(t) = tokens(t).Replace("_", " ")
                                        headerLine = headerLine + tokens(t) + ","
                                        t += 1
                                    End While
                                    t = 0
                                    While t < 3 'initial columns Parameter,value,average
                                        Dim columnHeader As ColumnHeader = New ColumnHeader
                                        columnHeader.Text = " "
                                        ListView1.Columns.Add(columnHeader)
                                        If t = 0 Then
                                            ' Widths are given for a 240-pixel screen and then
                                            ' scaled, so 115 becomes 230 at 480 wide.
                                            ListView1.Columns.Item(t).Width = CInt(115 * myWidth / 240)
                                        Else
                                            ListView1.Columns.Item(t).Width = CInt(57 * myWidth / 240)
                                        End If
                                        t += 1
                                    End While
                                    t = 2


                                End If
                            End If
                            If commandsToExecute.IndexOf("|") <> -1 Then
                                commandsToExecute = commandsToExecute.Substring(commandsToExecute.IndexOf("|") + 1)
                            Else
                                commandsToExecute = ""
                            End If
                        Catch e As Exception
                            HandleError("hdr", e, TRACEONLY)
                        End Try
                        '*****************************************************
                    Case currentCommand = "gui -on"
                        Try
                            ' The head stays until a reply containing 'on' arrives.
                            If responseFromLastCommand.IndexOf("on") <> -1 Then
                                If commandsToExecute.IndexOf("|") <> -1 Then
                                    commandsToExecute = commandsToExecute.Substring(commandsToExecute.IndexOf("|") + 1)
                                Else
                                    commandsToExecute = ""
                                End If
                            End If

                        Catch exc As Exception
                            HandleError("gui", exc, TRACEONLY)
                        End Try
                        '*****************************************************
                    Case currentCommand = "dir"
                        Try
                            ' A data line from scrolling is not a listing and is dropped.
                            If responseFromLastCommand.IndexOf("#DATA") <> -1 Then
                                responseFromLastCommand = ""
                            ElseIf (String.Compare(responseFromLastCommand, lastdir) <> 0) And (responseFromLastCommand.Length > 7) Then
                                lastdir = responseFromLastCommand
                                FileForm.InitFileList()
                                NewMantaLog.InitExistingFileList()
                                ' A reply starting with '*' only advances the progress bar.
                                If responseFromLastCommand.StartsWith("*") Then
                                    UpdateToolStripProgressBar()

                                ElseIf dataArray.Length = 2 Then
                                    Dim dirLines As String()
                                    Dim lineIndex As Integer

                                    dirLines = responseFromLastCommand.Split(Chr(13))

                                    lineIndex = 0
                                    While dirLines(lineIndex).IndexOf("*") = -1
                                        If dirLines(lineIndex).IndexOf("CAL.LOG") = -1 Then
                                            FileForm.AddToFileList(dirLines(lineIndex))
                                            NewMantaLog.AddToExistingFileList(dirLines(lineIndex))
                                        End If
                                        lineIndex += 1

                                    End While
                                    FileForm.ReselectFiles()
                                    FileForm.RedrawGraphs()
                                    NewMantaLog.RedrawGraphs()
                                    UpdateToolStripProgressBar()
                                End If
                            End If
                            responseFromLastCommand = ""
                            If commandsToExecute.IndexOf("|") <> -1 Then
                                commandsToExecute = commandsToExecute.Substring(commandsToExecute.IndexOf("|") + 1)
                            Else
                                commandsToExecute = ""

                            End If
                        Catch e As Exception
                            HandleError("dir", e, TRACEONLY)
                        End Try

                        '*****************************************************
                    Case currentCommand = "si"
                        Try
                            ' A reply starting with '*' counts as done. A sensor list needs
                            ' 'Sensor Info:' in its first line and a prompt; any other reply
                            ' leaves 'si' as head to be resent.
                            If responseFromLastCommand.StartsWith("*") Then
                                UpdateToolStripProgressBar()
                                If commandsToExecute.IndexOf("|") <> -1 Then
                                    commandsToExecute = commandsToExecute.Substring(commandsToExecute.IndexOf("|") + 1)

                                Else
                                    commandsToExecute = ""
                                End If
                            ElseIf (dataArray(0).IndexOf("Sensor Info:") <> -1) And (responseFromLastCommand.IndexOf(">") <> -1) Then
                                sensors = responseFromLastCommand.Split(Chr(13))
                                If responseFromLastCommand.IndexOf("DPTH") <> -1 Then
                                    hasDepthSensor = True
                                End If

                                UpdateToolStripProgressBar()
                                If commandsToExecute.IndexOf("|") <> -1 Then
                                    commandsToExecute = commandsToExecute.Substring(commandsToExecute.IndexOf("|") + 1)
                                Else
                                    commandsToExecute = ""
                                End If
                            End If
                        Catch e As Exception
                            HandleError("si", e, TRACEONLY)
                        End Try
                        '*****************************************************
                    Case currentCommand.IndexOf("bp") <> -1
                        Try
                            If commandsToExecute.IndexOf("|") <> -1 Then
                                commandsToExecute = commandsToExecute.Substring(commandsToExecute.IndexOf("|") + 1)
                            Else
                                commandsToExecute = ""
                            End If
                        Catch exc As Exception
                            HandleError("bp", exc, TRACEONLY)
                        End Try
                        '*****************************************************
                    Case currentCommand.IndexOf("delcustom") <> -1
                        Try
                            ' Shows the result and clears the flag set by MenuItem7_Click.
                            If responseFromLastCommand.IndexOf("Param deleted") <> -1 Then
                                MessageBox.Show("Parameter deleted.", "Success")
                            Else
                                MessageBox.Show("Parameter not deleted.  Check the name and try again.", "Error")

                            End If
                            customParamFormShowing = False
                            Me.Refresh()

                            If commandsToExecute.IndexOf("|") <> -1 Then
                                commandsToExecute = commandsToExecute.Substring(commandsToExecute.IndexOf("|") + 1)
                            Else
                                commandsToExecute = ""
                            End If
                        Catch exc As Exception
                            HandleError("delcustom", exc, TRACEONLY)
                        End Try
                        '*****************************************************
                    Case currentCommand.IndexOf("custom") <> -1
                        Try
                            If responseFromLastCommand.IndexOf("Param created") <> -1 Then
                                MessageBox.Show("Parameter created.  You can use it in scrolling or logging.", "Success")
                            Else
                                MessageBox.Show("Parameter not created.  Check the name and equation and try again.", "Error")
                            End If
                            customParamFormShowing = False
                            Me.Refresh()
                            If commandsToExecute.IndexOf("|") <> -1 Then
                                commandsToExecute = commandsToExecute.Substring(commandsToExecute.IndexOf("|") + 1)
                            Else
                                commandsToExecute = ""
                            End If
                        Catch exc As Exception
                            HandleError("custom", exc, TRACEONLY)
                        End Try
                        '*****************************************************
                    Case currentCommand = "p"
                        Try
                            If responseFromLastCommand.StartsWith("*") Then
                                UpdateToolStripProgressBar()
                                If commandsToExecute.IndexOf("|") <> -1 Then
                                    commandsToExecute = commandsToExecute.Substring(commandsToExecute.IndexOf("|") + 1)

                                Else
                                    commandsToExecute = ""
                                End If
                            Else
                                Dim k As Integer
                                ' Lines before the prompt line each describe a parameter.
                                ' 'Temp_C,2,30' sets up graph 0 titled 'Temp C' with '30', the
                                ' text after the last comma; a line with no comma gets 10. Replace
                                ' keeps the length, so the comma index found in the raw line still
                                ' fits.
                                params = responseFromLastCommand.Split(Chr(13))
                                k = 0
                                numberOfSensorParams = 0
                                Graphs.InitGraphs()
                                SensorInfo.InitInfoList()
                                SensorInfo.AddToInfoList()

                                While params(k).IndexOf(">") = -1
                                    If InStr(params(k), ",") Then
                                        Graphs.SetUpGraph(k, params(k).Replace("_", " ").Substring(0, params(k).IndexOf(",")), params(k).Substring(params(k).LastIndexOf(",") + 1))
                                    Else
                                        Graphs.SetUpGraph(k, params(k), 10)
                                    End If
                                    numberOfSensorParams += 1

                                    k += 1
                                End While
                                ' Turns the count into the last index: 3 parameter lines give 2.
                                If numberOfSensorParams > 0 Then
                                    numberOfSensorParams -= 1
                                End If
                                SensorInfo.RedrawGraphs()
                                UpdateToolStripProgressBar()

                                If commandsToExecute.IndexOf("|") <> -1 Then
                                    commandsToExecute = commandsToExecute.Substring(commandsToExecute.IndexOf("|") + 1)
                                Else
                                    commandsToExecute = ""
                                End If
                            End If

                        Catch e As Exception
                            HandleError("p", e, TRACEONLY)
                        End Try
                        '*****************************************************
                    Case currentCommand.StartsWith("writeparameters")
                        Try
                            ' Any 'E' in the buffer counts as failure; the head is dropped either
                            ' way.
                            If keepReceivedString.IndexOf("E") <> -1 Then
                                HandleError("writeparameters", New System.Exception("Changing parameters failed."), SHOWMSG)
                            End If
                            If commandsToExecute.IndexOf("|") <> -1 Then
                                commandsToExecute = commandsToExecute.Substring(commandsToExecute.IndexOf("|") + 1)
                            Else
                                commandsToExecute = ""
                            End If
                        Catch exc As Exception
                            HandleError("writeparameters", exc, TRACEONLY)
                        End Try
                        '*****************************************************
                    Case currentCommand.StartsWith("wconfig")
                        Try
                            ' Without 'OK' in the buffer the flash write counts as failed; the
                            ' head is dropped either way.
                            If keepReceivedString.IndexOf("OK") = -1 Then
                                HandleError("wconfig", New System.Exception("Writing flash failed."), SHOWMSG)
                            End If
                            If commandsToExecute.IndexOf("|") <> -1 Then
                                commandsToExecute = commandsToExecute.Substring(commandsToExecute.IndexOf("|") + 1)
                            Else
                                commandsToExecute = ""
                            End If
                        Catch exc As Exception
                            HandleError("wconfig", exc, TRACEONLY)
                        End Try
                        '*****************************************************
                    Case currentCommand = "p -l"
                        Try
                            ' Accepted only when the first line has four comma fields; otherwise
                            ' 'p -l' stays head and is resent.
                            If dataArray.Length = 4 Then
                                Dim paramLines() As String

                                InitCalibrateMenu()
                                SensorInfo.InitParamTable()

                                paramLines = responseFromLastCommand.Split(Chr(13))
                                Dim lineIndex As Integer = 0
                                ' Each line up to the prompt goes, with '_' as ' ', to the sensor
                                ' table, and to the calibrate menu when its fourth field is C.
                                While paramLines(lineIndex).IndexOf(">") = -1

                                    paramLines(lineIndex) = paramLines(lineIndex).Replace("_", " ")
                                    SensorInfo.AddToParamSensorTable(paramLines(lineIndex))

                                    AddToCalibrateMenu(paramLines(lineIndex))
                                    lineIndex += 1
                                End While
                                SensorInfo.paramSensorTable = SensorInfo.paramSensorTable.Trim(",")
                                UpdateToolStripProgressBar()
                                While paramLines(lineIndex).IndexOf(">") = -1
                                    lineIndex += 1
                                End While

                                If commandsToExecute.IndexOf("|") <> -1 Then
                                    commandsToExecute = commandsToExecute.Substring(commandsToExecute.IndexOf("|") + 1)
                                Else
                                    commandsToExecute = ""
                                End If
                            End If
                        Catch exc As Exception
                            HandleError("p -l", exc, TRACEONLY)
                        End Try
                        '*****************************************************
                    Case currentCommand.StartsWith("log")
                        Try
                            ' Needs a first line of two fields. The text from 'logging' on is
                            ' split at commas. Field 0 gives on or off; field 1 gives the file
                            ' name between its first pair of quotes and the interval as its fifth
                            ' space-separated word.
                            If dataArray.Length = 2 Then
                                UpdateToolStripProgressBar()
                                If responseFromLastCommand.IndexOf("logging") <> -1 Then
                                    responseFromLastCommand = responseFromLastCommand.Substring(responseFromLastCommand.IndexOf("logging"))
                                    Dim readArray() As String = responseFromLastCommand.Split(","c)
                                    Dim nameArray() As String = readArray(1).Split(""""c)
                                    Dim valuesArray() As String = readArray(1).Split(" "c)
                                    logFileName = nameArray(1)
                                    If readArray(0).IndexOf("on") <> -1 Then
                                        loggingIsOn = True
                                        Logging.Text = "Log ON"
                                    Else
                                        loggingIsOn = False

                                        Logging.Text = "Log OFF"
                                    End If
                                    loggingInterval = valuesArray(4)

                                End If
                                If commandsToExecute.IndexOf("|") <> -1 Then
                                    commandsToExecute = commandsToExecute.Substring(commandsToExecute.IndexOf("|") + 1)
                                Else
                                    commandsToExecute = ""
                                End If
                            End If
                        Catch exc As Exception
                            HandleError("log", exc, TRACEONLY)
                        End Try
                        '*****************************************************                
                    Case currentCommand.StartsWith("scroll -on")
                        ' Last step of the startup script: the probe is marked initialized and the
                        ' bar filled, and the repaint shows the snapshot status.
                        commandsToExecute = "" 'done with all commands except scrolling
                        mantaInitialized = True
                        ToolStripProgressBar1.Value = ToolStripProgressBar1.Maximum
                        Thread.Sleep(500)

                        Me.Invalidate()
                    Case currentCommand.StartsWith("scr -on")
                        commandsToExecute = ""
                    Case currentCommand = "scroll -off"
                        keepReceivedString = ""
                        If commandsToExecute.IndexOf("|") <> -1 Then
                            commandsToExecute = commandsToExecute.Substring(commandsToExecute.IndexOf("|") + 1)
                            ' A getfile after scroll -off switches mainTimer_Tick into transfer
                            ' and viewing mode, just before the tail of this method writes the
                            ' getfile.
                            If commandsToExecute.IndexOf("getfile") <> -1 Then
                                receivingFiles = True
                                viewingFiles = True
                            End If
                        Else
                            commandsToExecute = ""
                        End If

                    Case currentCommand = "p -del -all"
                        keepReceivedString = ""
                        If commandsToExecute.IndexOf("|") <> -1 Then
                            commandsToExecute = commandsToExecute.Substring(commandsToExecute.IndexOf("|") + 1)
                        Else
                            commandsToExecute = ""
                        End If
                    Case currentCommand.StartsWith("delete")
                        ' A reply with 'uccess', or one without ERR, is cleared. ERR shows the
                        ' reply and replaces the whole queue with a fresh 'dir', skipping the send
                        ' below.
                        If keepReceivedString.IndexOf("uccess") <> -1 Then

                            keepReceivedString = ""
                        ElseIf keepReceivedString.IndexOf("ERR") <> -1 Then
                            HandleError("File Manager", New System.Exception("failed: " + keepReceivedString), SHOWMSG)
                            commandsToExecute = "dir"
                            SendSerialData(commandsToExecute)
                            Exit Sub

                        Else
                            keepReceivedString = ""
                        End If
                        If commandsToExecute.IndexOf("|") <> -1 Then
                            commandsToExecute = commandsToExecute.Substring(commandsToExecute.IndexOf("|") + 1)
                        Else
                            commandsToExecute = ""
                        End If

                End Select
            End If


            ' Sends the new head, so replies chain through the queue.
            If commandsToExecute.IndexOf("|") <> -1 Then

                SendSerialData(commandsToExecute.Substring(0, commandsToExecute.IndexOf("|")))

            ElseIf commandsToExecute.Length > 0 Then
                SendSerialData(commandsToExecute)
            End If
        Catch Exc As Exception
            HandleError(Exc.Message, Exc, LOGASEVENT)
            ' After an unexpected error the lowercased head is written again.
            SendSerialData(currentCommand)

        End Try
    End Sub

    ''' <summary>
    ''' Opens a viewer on the transferred text. For files other than cal.log the first line is
    ''' dropped and the queue cleared; for cal.log scrolling is turned back on. Another leading line
    ''' is dropped when the text contains '#DATA' anywhere.
    ''' </summary>
    Public Sub ViewTheFile()
        Try
            If stringOfFilesToGet.Length > 0 Then
                Dim fileToView As String = ""

                fileToView = stringOfFilesToGet
                ViewFile1 = New ViewFile

                ViewFile1.Text = "Viewing " + fileToView
                ViewFile1.Visible = True

                If (Not (fileToView = "cal.log")) Then
                    viewReceivedString = viewReceivedString.Substring(viewReceivedString.IndexOf(Chr(13)) + 1)
                    commandsToExecute = ""

                Else
                    TurnOnScrolling()
                End If
                If viewReceivedString.IndexOf("#DATA") <> -1 Then
                    viewReceivedString = viewReceivedString.Substring(viewReceivedString.IndexOf(Chr(13)) + 1)
                End If
                ViewFile1.FillListView(viewReceivedString)

            End If
        Catch Ex As Exception
            HandleError(Ex.Message, Ex, TRACEONLY)
        End Try
    End Sub

    ''' <summary>
    ''' Saves one finished transfer and then requests the next name. The file name line comes first,
    ''' then the received text, appended to PathName. If names remain, the head name is dropped and
    ''' 'getfile' goes out for the next. After the last one scrolling resumes unless the file dialog
    ''' is open, and a message confirms unless viewing.
    ''' </summary>
    Public Sub WriteFile(ByVal fileStr As String)

        Try
            If (stringOfFilesToGet = Nothing) Then
                Exit Sub
            End If
            If stringOfFilesToGet.Length > 0 Then
                stringOfFilesToGet = stringOfFilesToGet.Trim()
            End If
            If stringOfFilesToGet.Length > 0 Then
                Dim fileToWrite As String = ""
                If stringOfFilesToGet.IndexOf(" ") <> -1 Then
                    fileToWrite = stringOfFilesToGet.Substring(0, stringOfFilesToGet.IndexOf(" "))
                Else
                    fileToWrite = stringOfFilesToGet
                End If
                fileToWrite = fileToWrite.Trim()
                If fileToWrite.IndexOf(Chr(10)) <> -1 Then
                    fileToWrite = fileToWrite.Substring(1)
                End If
                If ((Not (savedSettings.exportFolderLocation = Nothing)) AndAlso (savedSettings.exportFolderLocation.Length > 0)) Then
                    PathName = (savedSettings.exportFolderLocation + ("\" + savedFileName))
                End If
                fileStr = fileToWrite + vbCrLf + fileStr
                myWriter = New StreamWriter(PathName, True)
                myWriter.Write(fileStr)
                myWriter.Flush()
                myWriter.Close()

                ' 'A.CSV B.CSV' becomes 'B.CSV', and savedFileName follows so the next PathName
                ' matches the next file.
                If (Not (stringOfFilesToGet.Length = 0) And Not (stringOfFilesToGet.IndexOf(" ") = -1)) Then
                    stringOfFilesToGet = stringOfFilesToGet.Substring(stringOfFilesToGet.IndexOf(" ") + 1)
                    If stringOfFilesToGet.IndexOf(" ") <> -1 Then
                        savedFileName = stringOfFilesToGet.Substring(0, stringOfFilesToGet.IndexOf(" "))
                        SendSerialData("getfile " + stringOfFilesToGet.Substring(0, stringOfFilesToGet.IndexOf(" ")))
                    Else
                        savedFileName = stringOfFilesToGet
                        SendSerialData("getfile " + stringOfFilesToGet)
                    End If
                Else
                    stringOfFilesToGet = ""
                    FileForm.SetFileLabel()
                    ' Leaving transfer mode returns mainTimer_Tick to line parsing.
                    receivingFiles = False
                    If fileFormShowing = False Then
                        commandsToExecute = "scr -on"
                        SendSerialData(commandsToExecute)
                    End If

                    If viewingFiles = False Then
                        MessageBox.Show("All Files Written", "")
                    End If

                End If
            End If
        Catch Ex As Exception
            HandleError(Ex.Message, Ex, TRACEONLY)
            fileStr = ""

        End Try
    End Sub

#End Region

#Region "Script Buttons"

    ''' <summary>
    ''' Shows the snapshot file in a new viewer. With no location set, the viewer gets empty text.
    ''' </summary>
    Private Sub ViewSnapshotFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewSnapshotFile.Click
        Try
            Dim viewSSFile As ViewFile = New ViewFile
            Dim snapshotText As String = ""

            If (savedSettings.SnapshotFileLocation <> Nothing) AndAlso (savedSettings.SnapshotFileLocation.Length > 0) Then
                Dim ssFile As String = savedSettings.SnapshotFileLocation

                If Not File.Exists(ssFile) Then
                    MessageBox.Show("Snapshot file not found.")
                    Exit Sub
                End If
                HandleError("Snapshot " + keepReceivedString, New System.Exception("No Error"), TRACEONLY)
                Dim ssReader As StreamReader = New StreamReader(ssFile)
                snapshotText = ssReader.ReadToEnd()
                ssReader.Close()

            End If
            viewSSFile.Visible = True
            If savedSettings.SnapshotFileLocation.IndexOf("\") <> -1 Then
                viewSSFile.Text = savedSettings.SnapshotFileLocation.Substring(savedSettings.SnapshotFileLocation.LastIndexOf("\") + 1)
            Else
                viewSSFile.Text = savedSettings.SnapshotFileLocation
            End If
            viewSSFile.FillListView(snapshotText)
            viewSSFile.Show()
        Catch Ex As Exception
            HandleError(Ex.Message, Ex, TRACEONLY)
        End Try

    End Sub

    ''' <summary>
    ''' Central error sink. An exception whose message is 'No Error' is not traced, so the calls
    ''' that pass a received buffer that way write nothing. Others go to myListener with their
    ''' stack. errorType 1 or more also shows a box, and 8 or more closes the form: SHOWMSG +
    ''' LOGASEXC = 5 shows a box but keeps the form open.
    ''' </summary>
    Public Sub HandleError(ByVal source As String, ByVal exc As Exception, ByVal errorType As Integer)
        Try
            myListener.IndentLevel = myListener.IndentLevel + 1

            If exc.Message = "No Error" Then
                If commandsToExecute = "snapshot" Then
                    commandsToExecute = "snapshot"
                End If
            Else


                myListener.WriteLine(source + " Error: " + exc.Message + vbCrLf + exc.StackTrace)
            End If
            myListener.IndentLevel = myListener.IndentLevel - 1
            If errorType >= SHOWMSG Then

                MsgBox(source + " Error: " + exc.Message + vbCrLf + exc.StackTrace)

                If errorType >= LOGASQUIT Then
                    Me.Close()

                End If


            End If


        Catch e As Exception
            ' A failure inside the handler itself is reported once per run.
            If showedHandleErrorError = False Then
                showedHandleErrorError = True
                MessageBox.Show("Another process has locked a file in use by Manta Minder, or out of memory")
            End If
        End Try
    End Sub

    Private Sub PHToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Calibrate_Click(sender, e)
    End Sub

    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Calibrate_Click(sender, e)
    End Sub


#End Region

#Region "Logging Click - Start and Stop Logging"
    ''' <summary>
    ''' Toggles logging on the probe. A sender equal to the string 'Nothing', as passed by
    ''' Calibrate_Click, only resets the label. Otherwise the flag and label flip at once and the
    ''' queue becomes scroll -off, the log change, wconfig and scroll -on; only scroll -off is
    ''' written here.
    ''' </summary>
    Private Sub Logging_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logging.Click
        If (Not (sender.Equals("Nothing"))) Then
            If Not loggingIsOn Then
                loggingIsOn = True
                Logging.Text = "Log ON"

                commandsToExecute = "scroll -off|log -on -f " + logFileName + "|wconfig|scroll -on -t " + savedSettings.ScrollInterval.ToString()
                SendSerialData(commandsToExecute.Substring(0, commandsToExecute.IndexOf("|")))
            Else
                loggingIsOn = False

                Logging.Text = "Log OFF"
                commandsToExecute = "scroll -off|log -off|wconfig|scroll -on -t " + savedSettings.ScrollInterval.ToString()
                SendSerialData(commandsToExecute.Substring(0, commandsToExecute.IndexOf("|")))

            End If
        Else
            Logging.Text = "Log OFF"
        End If
    End Sub

#End Region

#Region "Menu Items"

    ''' <summary>
    ''' Confirms or picks the export folder and returns True once one is set. An empty or Nothing
    ''' path becomes 'none' in the caller's variable and opens the folder browser. Otherwise the
    ''' user keeps it (Yes), browses for another (No) or cancels.
    ''' </summary>
    Public Function SetExportFileLocation(ByRef exportPath As String) As Object
        If exportPath <> Nothing Then
            If exportPath.Length > 0 Then
                FolderBrowserDialog1.selectedPath = exportPath
            Else
                exportPath = "none"
            End If
        Else
            exportPath = "none"
        End If
        If exportPath = "none" Then
            If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
                exportPath = FolderBrowserDialog1.selectedPath
                Return True
            End If
            MessageBox.Show("No Export Folder was defined, so log file cannot be exported")
        Else
            Dim answer As DialogResult = MessageBox.Show("Export to " + exportPath + "?", "Exporting", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
            If answer = DialogResult.Yes Then
                Return True
            End If
            If answer = DialogResult.No Then
                If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
                    ' The browsed folder goes straight into the settings rather than into
                    ' exportPath.
                    savedSettings.exportFolderLocation = FolderBrowserDialog1.selectedPath
                    Return True
                End If
                MessageBox.Show("No Export Folder was defined, so log file cannot be exported")
            Else
                MessageBox.Show("Export Canceled")
            End If
        End If
        Return False
    End Function

    Private Sub SetExportFileLocation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetExportFileLocationToolStripMenuItem.Click
        Try
            SetExportFileLocation(savedSettings.exportFolderLocation)
        Catch exc As Exception
            HandleError(Me.Name, exc, SHOWMSG + LOGASEXC)
        End Try
    End Sub

    ''' <summary>
    ''' Lists the .csv files of the export folder with their last write time and opens SSFileForm.
    ''' Any path containing 'csv' passes the filter, and minutes are not padded, so 9:05 reads
    ''' '9:5'.
    ''' </summary>
    Private Sub SetSnapshotLocation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetSnapshotLocation.Click
        SSFileForm.InitFileList()
        Dim files As String()
        Try
            files = Directory.GetFiles(savedSettings.exportFolderLocation)
        Catch exc As Exception
            HandleError(Me.Name, exc, SHOWMSG + LOGASEXC)
            Exit Sub
        End Try
        Dim fileName As String
        Dim writeTime As DateTime
        For Each fileName In files
            If fileName.IndexOf("csv") <> -1 Then
                writeTime = File.GetLastWriteTime(fileName)
                SSFileForm.AddToFileList(fileName + "," + writeTime.Month.ToString() + "/" + writeTime.Day.ToString() + "/" + writeTime.Year.ToString() + " " + writeTime.Hour.ToString() + ":" + writeTime.Minute.ToString())
            End If
        Next
        SSFileForm.RedrawGraphs()
        SSFileForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Copies the file list from whichever dialog was open into the other one.
    ''' </summary>
    Private Sub SyncFileLists()
        Dim item As ListViewItem
        If fileFormShowing Then
            NewMantaLog.InitExistingFileList()
            For Each item In FileForm.ListView1.Items
                NewMantaLog.AddToExistingFileList(item)
            Next
            NewMantaLog.RedrawGraphs()
        Else
            FileForm.InitFileList()
            For Each item In NewMantaLog.ListView1.Items
                FileForm.AddToFileList(item)
            Next
            FileForm.RedrawGraphs()
        End If
    End Sub

    ''' <summary>
    ''' Both replace the whole queue, so pending commands are dropped; nothing is sent before
    ''' initialization.
    ''' </summary>
    Private Sub TurnOnScrolling()
        If mantaInitialized Then
            commandsToExecute = "scroll -on -t " + savedSettings.ScrollInterval.ToString()
            SendSerialData(commandsToExecute)
        End If
    End Sub

    Private Sub TurnOffScrolling()
        If mantaInitialized Then
            commandsToExecute = "scroll -off"
            SendSerialData(commandsToExecute)
        End If
    End Sub

#Region "Capt Stuff"

    Private Sub ManageMantaFilesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManageMantaFilesToolStripMenuItem.Click
        FileForm.exportAll = False
        showFileForm()
    End Sub

    ''' <summary>
    ''' Stops scrolling and queues 'dir' so the dialog gets a fresh listing. The modal dialog blocks
    ''' here while the timers keep parsing; afterwards the lists are synced and scrolling resumes.
    ''' </summary>
    Private Sub showFileForm()
        fileFormShowing = True
        FileForm.alreadyShowing = False
        commandsToExecute = "scroll -off|dir"
        SendSerialData("scroll -off")

        FileForm.ShowDialog()
        Me.SyncFileLists()
        fileFormShowing = False

        TurnOnScrolling()
    End Sub

    ''' <summary>
    ''' Appends one data line to the snapshot file. Markers, CR, LF and '&gt;' are removed, the circ
    ''' status field is dropped when present, and GPS columns follow an empty annotation column.
    ''' </summary>
    Private Sub WriteToCaptureFile(ByVal fileStr As String)
        If ((savedSettings.SnapshotFileLocation = Nothing) OrElse (savedSettings.SnapshotFileLocation.Length = 0)) Then
            Return
        End If

        Dim ssFName As String = savedSettings.SnapshotFileLocation

        Dim ssWriter As StreamWriter
        ' The header is written only when the file does not exist yet.
        Dim fileExists As Boolean = File.Exists(ssFName)
        ssWriter = New StreamWriter(ssFName, True)
        fileStr = fileStr.Replace("#DATA: ", "")

        'hopefully i will not see these tags eventually
        fileStr = fileStr.Replace(Chr(10), "")
        fileStr = fileStr.Replace(Chr(13), "")
        fileStr = fileStr.Replace(">", "")

        'strip the circstatus if necessary
        If circStatusIsPresent Then
            ' Drops field 2: 'd,t,c,v1,v2' becomes 'd,t,v1,v2'.
            Dim tokens() As String = fileStr.Split(DATADELIMITER)
            If tokens.Length > 2 Then

                fileStr = tokens(0) + "," + tokens(1)
                Dim i As Int16 = 3
                While i < tokens.Length
                    fileStr += ("," + tokens(i))
                    i += 1
                End While
            End If
        End If

        If Not fileExists Then
            'need to add a header line
            If gpsActive Then
                fileStr = headerLine + "Annotation,UTC Time,Lat,Long" + vbCrLf + fileStr
            Else
                fileStr = headerLine + "Annotation" + vbCrLf + fileStr
            End If
        End If
        ssWriter.Write(fileStr)
        If gpsActive Then
            ' ',,' ends the data and leaves the Annotation column empty before the GPS columns.
            ssWriter.Write(",," + GPSForm.UTCTimeLabel.Text + "," + GPSForm.LatitudeLabel.Text + "," + GPSForm.LongitudeLabel.Text)
        End If
        ssWriter.Write(vbCrLf)
        ssWriter.Flush()
        ssWriter.Close()

    End Sub

    ''' <summary>
    ''' After a log file is chosen, offers to start logging with it, then syncs the file lists.
    ''' </summary>
    Private Sub SetLogFileNameToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetLogFileNameToolStripMenuItem.Click
        newMantaLogFormShowing = True

        If NewMantaLog.ShowDialog() = DialogResult.OK Then

            If Not loggingIsOn Then
                If MessageBox.Show("Turn Logging On?", "Logging is Off", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                    loggingIsOn = True

                    commandsToExecute = "scroll -off|log -on -f " + NewMantaLog.chosenFile + "|wconfig|scroll -on -t " + savedSettings.ScrollInterval.ToString()
                    SendSerialData(commandsToExecute.Substring(0, commandsToExecute.IndexOf("|")))
                End If

            End If
            SyncFileLists()

        End If

        newMantaLogFormShowing = False

    End Sub

    ''' <summary>
    ''' Applies the sensor dialog. OK builds the checked names with '_' for spaces and queues scroll
    ''' -off, p -del -all, writeparameters with those names, wconfig, p, hdr and scroll -on.
    ''' Checking 'Temp C' and 'pH' gives 'writeparameters Temp_C,pH'. Cancel only re-reads the
    ''' parameter list, and only scroll -off is written here.
    ''' </summary>
    Private Sub SensorInfoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SensorInfoToolStripMenuItem.Click
        Dim i As Integer
        Dim sensorInput As String = ""
        Try
            If loggingIsOn = True Then
                If MessageBox.Show("Changing parameters will affect the active log file and snapshot file.  Continue?", "Logging is Active", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.No Then
                    Exit Sub
                End If
            End If
            sensorInfoFormShowing = True
            If SensorInfo.ShowDialog = DialogResult.OK Then
                Graphs.InitGraphs()
                ' Here it counts names; the 'p' reply later turns it into a last index.
                numberOfSensorParams = 0
                sensorInput = ""
                parametersChanged = True
                For i = 0 To SensorInfo.ListView1.Items.Count - 1
                    If SensorInfo.ListView1.Items.Item(i).Checked() Then
                        sensorInput += (SensorInfo.ListView1.Items.Item(i).SubItems(0).Text).Replace(" ", "_")
                        sensorInput += ","
                        numberOfSensorParams += 1

                    End If
                Next

                sensorInput = sensorInput.Trim(",")
                Me.params = sensorInput.Split(","c)
                sensorInput = ("p -del -all|writeparameters " + sensorInput + "|wconfig|p|hdr")
                commandsToExecute = "scroll -off|" + sensorInput + "|scroll -on"
                SendSerialData(commandsToExecute.Substring(0, commandsToExecute.IndexOf("|")))
            Else
                commandsToExecute = "scroll -off|p|scroll -on"
                SendSerialData(commandsToExecute.Substring(0, commandsToExecute.IndexOf("|")))

            End If
            sensorInfoFormShowing = False
        Catch exc As Exception
            HandleError(exc.Message, exc, SHOWMSG)
        End Try

    End Sub

#End Region
    ''' <summary>
    ''' Single-row view: ListView2 holds the newest reading, and the reading it replaces moves to
    ''' the top of ListView1.
    ''' </summary>
    Private Sub AddToMainListViewItem(ByVal itemText As String)
        Dim itemAsString As String
        Dim i As Integer
        If itemText.Length > 0 Then
            ' Take care of leading chars: /t , space
            ' Each Trim strips only its own character from both ends, so the order matters. A line
            ' ending in ">" then CR is cleared of both, but one ending in CR then ">" keeps the
            ' CR.
            itemText = itemText.Trim(Chr(12))
            itemText = itemText.Trim(Chr(10))
            itemText = itemText.Trim(Chr(13))
            itemText = itemText.Trim(Chr(62)) 'Chr(62) Is >
            itemText = itemText.Trim(Chr(63)) 'Chr(63) Is ?
        End If
        If ListView2.Items.Count > 0 Then
            itemAsString = ""
            For i = 0 To ListView2.Items(0).SubItems.Count - 1
                itemAsString += (ListView2.Items(0).SubItems(i).Text)
                itemAsString += CStr(DATADELIMITER)
            Next

            ' The row is rebuilt by joining its cells with the delimiter and splitting again,
            ' which adds one empty cell at the end.
            ListView1.Items.Insert(0, New ListViewItem(itemAsString.Split(DATADELIMITER)))
            ListView2.Items.Clear()
        End If

        ListView2.Items.Insert(0, New ListViewItem(itemText.Split(DATADELIMITER)))

    End Sub

#Region "Settings Items"


    ''' <summary>
    ''' Stores the chosen time and sends only its minutes: 1:30 sends 'auto-off 30' and the hour is
    ''' not sent.
    ''' </summary>
    Private Sub AutoShutDownTimeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutoShutDownTimeToolStripMenuItem.Click
        Try
            Dim t As DateTime
            t = savedSettings.TimeUntilShutdown
            If (GetTimeFromDialog(t, "Set Auto Shutdown Time")) Then
                savedSettings.TimeUntilShutdown = t
                SendSerialData(("auto-off " + t.Minute.ToString))
            End If
        Catch e2 As Exception
            HandleError(Me.Name, e2, LOGASEVENT)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the time in settings only; nothing is sent to the probe. The circ warmup handler
    ''' below works the same way.
    ''' </summary>
    Private Sub DOWarmupTimeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DOWarmupTimeToolStripMenuItem.Click
        Try
            Dim t As DateTime
            t = savedSettings.DOWarmupTime
            If (GetTimeFromDialog(t, "Set DO Warmup Time")) Then
                savedSettings.DOWarmupTime = t
            End If
        Catch e2 As Exception
            HandleError(Me.Name, e2, LOGASEVENT)
        End Try
    End Sub

    Private Sub CircWarmupTimeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CircWarmupTimeToolStripMenuItem.Click
        Try
            Dim t As DateTime
            t = savedSettings.CircWarmupTime
            If (GetTimeFromDialog(t, "Set circ Warmup Time")) Then
                savedSettings.CircWarmupTime = t
            End If
        Catch e2 As Exception
            HandleError(Me.Name, e2, LOGASEVENT)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True and sets thisTime to today at the dialog's time only when the dialog returns OK.
    ''' Otherwise thisTime is unchanged.
    ''' </summary>
    Private Function GetTimeFromDialog(ByRef thisTime As DateTime, ByVal titleString As String) As Boolean

        Try

            TimeSet.Text = titleString
            timeToDisplay = thisTime
            If (TimeSet.ShowDialog() = DialogResult.OK) Then
                thisTime = DateTime.Today.Add(TimeSet.DateTimePicker1.Value.TimeOfDay)
                Return True
            End If
        Catch e As Exception
            HandleError(Me.Name, e, LOGASEVENT)
        End Try
        Return False
    End Function


#End Region

#Region "Calibrate"

    ''' <summary>
    ''' Removes every calibrate entry after the first two, so the 'p -l' reply can add fresh ones.
    ''' </summary>
    Private Sub InitCalibrateMenu()
        While CalibrateToolStripMenuItem.MenuItems.Count > 2
            CalibrateToolStripMenuItem.MenuItems.RemoveAt(2)
        End While
    End Sub

    ''' <summary>
    ''' Adds a calibrate entry for a parameter line whose fourth field is 'C': 'pH,x,y,C' adds 'pH
    ''' ...'. On an error the menu is emptied and holds only 'None'.
    ''' </summary>
    Private Sub AddToCalibrateMenu(ByVal itemToAdd As String)
        Dim subItems() As String
        Try
            If InStr(itemToAdd, CStr(DATADELIMITER)) Then
                subItems = itemToAdd.Split(DATADELIMITER)
                If subItems.Length > 3 Then
                    If subItems(3) = "C" Then
                        DropDownItem1 = New System.Windows.Forms.MenuItem
                        DropDownItem1.Text = (subItems(0)) + " ..."
                        AddHandler DropDownItem1.Click, AddressOf Calibrate_Click
                        CalibrateToolStripMenuItem.MenuItems.Add(DropDownItem1)
                    End If
                End If

            End If
        Catch exc As Exception
            HandleError(exc.Message, exc, LOGASEVENT)
            CalibrateToolStripMenuItem.MenuItems.Clear()
            DropDownItem1 = New System.Windows.Forms.MenuItem
            DropDownItem1.Text = "None"
            CalibrateToolStripMenuItem.MenuItems.Add(DropDownItem1)
        End Try
    End Sub

    ''' <summary>
    ''' Opens calibration for the clicked entry. The sensor type is the text before the first '.',
    ''' so 'pH ...' gives 'pH ' with its trailing space. The logging flag and label go off, but no
    ''' log command is queued here. The dialog is modal, and scrolling is turned on again when it
    ''' closes.
    ''' </summary>
    Private Sub Calibrate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try
            Dim currentMenuItem As MenuItem = sender
            Dim typeAsString As String
            'Calibration kills the logging state, so turn it off
            If loggingIsOn = True Then
                If MessageBox.Show("Calibrating a sensor will turn logging off.  Continue?", "Logging is Active", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.No Then
                    Exit Sub
                End If
            End If
            typeAsString = currentMenuItem.Text
            CalibrateSubForm.SensorType = typeAsString.Substring(0, typeAsString.IndexOf("."))

            ' Set before the dialog, so mainTimer_Tick routes incoming lines to CalibrateSubForm
            ' and the keep-alive uses KEEPALIVE.
            calibrationFormShowing = True
            loggingIsOn = False

            Logging_Click("Nothing", Nothing)
            CalibrateSubForm.successfulYet = False
            If CalibrateSubForm.ShowDialog() = DialogResult.Cancel Then
                CustomMessageBox.autoClose = True
                CustomMessageBox.Line1 = "Calibration Exited."
                CustomMessageBox.Line2 = ""
                CustomMessageBox.Show()

            End If
            TurnOnScrolling()

            calibrationFormShowing = False

        Catch exc As Exception
            HandleError(Me.Name, exc, SHOWMSG + LOGASEXC)
        End Try


    End Sub

    ''' <summary>
    ''' Stops scrolling, waits 200 ms and opens the BP dialog. OK queues 'BP' with the typed value,
    ''' wconfig and scroll -on; Cancel only resumes scrolling.
    ''' </summary>
    Private Sub SetBPToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetBPToolStripMenuItem.Click
        Try
            If loggingIsOn = True Then
                If MessageBox.Show("Calibrating bp will turn logging off.  Continue?", "Logging is Active", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.No Then
                    Exit Sub
                End If
            End If

            TurnOffScrolling()
            Thread.Sleep(100)
            Thread.Sleep(100)
            bpFormShowing = True

            If SetBP.ShowDialog() = Windows.Forms.DialogResult.OK Then
                commandsToExecute = ("BP " + SetBP.BPTextBox.Text + "|wconfig|scroll -on -t " + savedSettings.ScrollInterval.ToString())

                SendSerialData(commandsToExecute.Substring(0, commandsToExecute.IndexOf("|")))

            Else
                TurnOnScrolling()
            End If
            bpFormShowing = False

        Catch exc As Exception
            bpFormShowing = False
            HandleError(Me.Name, exc, SHOWMSG + LOGASEXC)
        End Try

    End Sub


    ''' <summary>
    ''' ChangeDisplayOrderToolStripMenuItem_Click has an empty body, so the graphs open only when
    ''' Graphs already reports itself initialized.
    ''' </summary>
    Private Sub GraphingToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GraphingToolStripMenuItem.Click
        Try
            If Not Graphs.IsGraphInitialized Then


                ChangeDisplayOrderToolStripMenuItem_Click(sender, e)
            End If
            If Graphs.IsGraphInitialized Then
                Graphs.Show()
            End If
        Catch exc As Exception
            HandleError(exc.Message, exc, TRACEONLY)
        End Try
    End Sub

#End Region

#Region "Take a Snapshot"

    ''' <summary>
    ''' Button text containing 'Snapshot' takes a plain snapshot; the other button also opens
    ''' AnnotateForm. The queue becomes 'snapshot' only when a snapshot file is set. Its reply is
    ''' the next #DATA line, handled in mainTimer_Tick, which enables the buttons again.
    ''' </summary>
    Private Sub TakeaSnapshot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TakeaSnapshot.Click, TakeaSnapshotWithAnnotate.Click
        Try

            ' Send snapshot command
            Dim senderButton As Button = sender
            TakeaSnapshot.Enabled = False
            TakeaSnapshotWithAnnotate.Enabled = False
            If senderButton.Text.IndexOf("Snapshot") <> -1 Then
                annotateSnapshot = False
            Else
                annotateSnapshot = True
            End If
            If (savedSettings.SnapshotFileLocation <> Nothing) AndAlso (savedSettings.SnapshotFileLocation.Length > 0) Then


                commandsToExecute = "snapshot"
            End If


        Catch exc As Exception
            HandleError(Me.Name, exc, LOGASEVENT)
        End Try

    End Sub

#End Region

    Private Sub ExportAllFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportAllFiles.Click
        Try
            FileForm.exportAll = True
            showFileForm()

        Catch exc As Exception
            HandleError(Me.Name, exc, LOGASEVENT)
        End Try
    End Sub
    ''' <summary>
    ''' 'wipe' is written without being queued, so any reply is parsed as an unsolicited line.
    ''' </summary>
    Private Sub RunWiper_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WipeOneCycle.Click

        Try
            SendSerialData("wipe")
        Catch exc As Exception
            HandleError(Me.Name, exc, LOGASEVENT)
        End Try


    End Sub
#End Region

#Region "Display Functions"
    Private Sub ChangeDisplayOrderToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub


#End Region

#Region "Menu Items"

    ''' <summary>
    ''' Exit: settings are saved and formIsClosing is set before the port is flushed and closed;
    ''' with GPS on, a 300 ms pause comes first.
    ''' </summary>
    Private Sub MenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem9.Click

        Try
            savedSettings.SaveSettings()
            mantaInitialized = False

            If gpsActive Then
                ' formIsClosing stops DataReceived from posting more reads before the port closes.
                formIsClosing = True
                Thread.Sleep(300)
            End If
            If mantaPort.IsOpen Then
                formIsClosing = True
                mantaPort.DiscardInBuffer()
                mantaPort.DiscardOutBuffer()
                mantaPort.Close()
            End If
            Me.Close()
        Catch e1 As Exception
            Me.Close()

        End Try
    End Sub


#Region "Manta 2 Functions"
    ''' <summary>
    ''' Queues 'setwipe n|wconfig'. The setwipe reply is handled by the date branch, and this queue
    ''' holds no scroll -on.
    ''' </summary>
    Private Sub TurbidityWipesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TurbidityWipesToolStripMenuItem.Click
        If loggingIsOn = True Then
            If MessageBox.Show("Changing Turbidity settings will affect the active log file and snapshot file.  Continue?", "Logging is Active", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.No Then
                Exit Sub
            End If
        End If
        If TurbidityWipes.ShowDialog() = DialogResult.OK Then
            commandsToExecute = "setwipe " & TurbidityWipes.wipeNum & "|wconfig"
            SendSerialData(commandsToExecute.Substring(0, commandsToExecute.IndexOf("|")))
        End If
    End Sub

    ''' <summary>
    ''' Views the probe's cal.log. A copy in the export folder is deleted, the queue becomes scroll
    ''' -off then getfile, and the scroll -off reply switches on transfer and viewing modes.
    ''' ViewTheFile turns scrolling on again.
    ''' </summary>
    Private Sub CalRecordToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalRecordToolStripMenuItem.Click
        Try
            viewingFiles = True
            viewFileFormShowing = True
            viewReceivedString = ""
            stringOfFilesToGet = "cal.log"
            savedFileName = stringOfFilesToGet
            If ((Not (savedSettings.exportFolderLocation = Nothing)) AndAlso (savedSettings.exportFolderLocation.Length > 0)) Then
                PathName = (savedSettings.exportFolderLocation + ("\" + savedFileName))
            End If
            If File.Exists(PathName) Then
                File.Delete(PathName)
            End If
            showedViewFile = False
            quietTickCount = 0
            commandsToExecute = "scroll -off|getfile " + stringOfFilesToGet
            SendSerialData("scroll -off")
        Catch exc As Exception
            HandleError(Me.Name, exc, LOGASEVENT)
        End Try
    End Sub

    ''' <summary>
    ''' Flips the flag at once; the circ branch of ExecuteAsyncCommands sets the label when the
    ''' reply comes back without ERR.
    ''' </summary>
    Private Sub TurnCirculatorOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TurnCirculatorOn.Click
        Try
            If circulatorIsOn Then
                commandsToExecute = "circ -off"
                SendSerialData("circ -off")
                circulatorIsOn = False

            Else
                commandsToExecute = "circ -on"
                SendSerialData("circ -on")
                circulatorIsOn = True

            End If

        Catch e1 As Exception
            HandleError(Me.Name, e1, LOGASEVENT)
        End Try
    End Sub

    ''' <summary>
    ''' Yes from the dialog counts as OK and also confirms a sync to the PC clock. The two-digit
    ''' year text gets '20' in front.
    ''' </summary>
    Private Sub SetMantaTimeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetMantaTimeToolStripMenuItem.Click
        Dim result As DialogResult
        Try
            If loggingIsOn = True Then
                If MessageBox.Show("Changing Time/Date will affect the active log file and snapshot file.  Continue?", "Logging is Active", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.No Then
                    Exit Sub
                End If
            End If
            result = DateTimeSet.ShowDialog()
            If (result = DialogResult.OK) Or (result = DialogResult.Yes) Then

                commandsToExecute = "scroll -off|time " + DateTimeSet.Hour.Text + " " + DateTimeSet.Minute.Text + " " + DateTimeSet.Second.Text + "|date 20" + DateTimeSet.Year.Text + " " + DateTimeSet.Month.Text + " " + DateTimeSet.Day.Text + "|wconfig|scroll -on"
                SendSerialData(commandsToExecute.Substring(0, commandsToExecute.IndexOf("|")))
                If result = DialogResult.Yes Then
                    CustomMessageBox.autoClose = True
                    CustomMessageBox.Line1 = "Manta 2 was synched to PC"
                    CustomMessageBox.Line2 = ""
                    CustomMessageBox.Show()

                End If
            End If

        Catch e1 As Exception
            HandleError(Me.Name, e1, LOGASEVENT)
        End Try

    End Sub


    ''' <summary>
    ''' Takes the number before the first space of the menu text, so '15 sec' gives 15, ticks only
    ''' that entry and restarts scrolling with it. Text that does not convert leaves everything
    ''' unchanged.
    ''' </summary>
    Private Sub ScrollInterval_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim m As MenuItem = sender
        Dim m1 As MenuItem
        Try
            savedSettings.ScrollInterval = (Convert.ToUInt16(m.Text.Substring(0, m.Text.IndexOf(" "))))
            For Each m1 In ScrollIntervalToolStripMenuItem.MenuItems
                m1.Checked = False

            Next
            m.Checked = True
        Catch

            Exit Sub
        End Try

        TurnOnScrolling()
    End Sub

    ''' <summary>
    ''' Queues scroll -off, 'log -i interval -f name' and scroll -on with the dialog's values; only
    ''' scroll -off is written here.
    ''' </summary>
    Private Sub LoggingIntervalToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoggingIntervalToolStripMenuItem.Click
        LoggingSetup.LogFile = logFileName
        LoggingSetup.Interval = loggingInterval

        If loggingIsOn Then
            If MessageBox.Show("Changing this will affect the active log file.  Continue?", "Logging is Active", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.No Then
                Exit Sub
            End If
        End If

        If LoggingSetup.ShowDialog() = DialogResult.OK Then
            loggingInterval = LoggingSetup.Interval

            logFileName = LoggingSetup.LogFile

            commandsToExecute = "scroll -off|log -i " + loggingInterval + " -f " + logFileName + "|scroll -on"
            SendSerialData(commandsToExecute.Substring(0, commandsToExecute.IndexOf("|")))
        End If

    End Sub
    ''' <summary>
    ''' A new interval restarts scrolling. The keep-alive period is recomputed from it only in
    ''' Main_Load and after a silence.
    ''' </summary>
    Private Sub ScrollIntervalToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScrollIntervalToolStripMenuItem.Click

        ScrollSetup.Interval = savedSettings.ScrollInterval.ToString()
        If ScrollSetup.ShowDialog() = DialogResult.OK Then
            savedSettings.ScrollInterval = Convert.ToUInt16(ScrollSetup.Interval)
            TurnOnScrolling()
        End If
    End Sub

    Private Sub AboutButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutButton.Click
        ' ProductVersion can go out of sync with code, so hard code version here
        MessageBox.Show("Amphibian Version: " & ProdVer & " on " & myWidth & "x" & myHeight)
    End Sub

#End Region

#Region "GPS Unit"

    ''' <summary>
    ''' Toggles the GPS receiver. A failure is handled with LOGASQUIT, which shows the error and
    ''' closes the form.
    ''' </summary>
    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        Try
            If gpsActive Then

                gpsActive = False
                CloseGPSPort()

                MenuItem3.Text = ("Enable GPS")
                ' The position dialog entry is enabled again by mainTimer_Tick once a position
                ' arrives.
                MenuItem4.Enabled = False

            ElseIf OpenGPSPort() Then
                gpsActive = True

                MenuItem3.Text = ("Disable GPS")

            End If
        Catch e1 As Exception
            HandleError("OpenGPSPort()", e1, LOGASQUIT)

        End Try
    End Sub


    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click

        GPSForm.ShowDialog()

    End Sub
#End Region

#Region "Manta 2 Version"
    Private Sub Manta2VersionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Manta2VersionToolStripMenuItem.Click
        VersionForm.ShowDialog()

    End Sub
#End Region

#Region "Automatic Snapshot"

    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click

        If CaptureForm.ShowDialog() = DialogResult.OK Then
        End If

    End Sub

#End Region

#End Region

#Region "Main Timer"

    ''' <summary>
    ''' Parsing pass every 100 ms. New chunks are added to keepReceivedString and the GPS labels
    ''' refreshed. In transfer mode bytes accumulate until the line goes quiet, then the file goes
    ''' to WriteFile or ViewTheFile. Otherwise CR-ended lines are taken one at a time. With a
    ''' command pending, the buffer is matched to it and the pass ends; without one, each line is
    ''' routed by the open dialog or shown as readings with running averages.
    ''' </summary>
    Private Sub mainTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mainTimer.Tick
        Dim paramsChanged As Boolean = False

        Dim keep As String
        Dim dataArray() As String


        ' Without new bytes nothing is parsed, so text left in the buffer waits for the next
        ' chunk. Transfer mode still runs so quiet ticks are counted.
        If (ReceivedString.Length = 0) And (Not (receivingFiles)) Then
            Exit Sub
        End If
        keepReceivedString += (ReceivedString)

        If gpsActive Then
            Dim p As GpsPosition = gps.GetPosition()
            Dim ndx As Integer = 0
            Dim ds As GpsDeviceState = gps.GetDeviceState()

            If p IsNot Nothing Then

                MenuItem4.Enabled = True
                gpsCnt += 1
                If p.TimeValid Then

                    GPSForm.UTCTimeLabel.Text = (p.Time.ToShortDateString & " " & p.Time.Hour & ":" & p.Time.Minute & ":" & p.Time.Second)
                    GPSForm.LongitudeLabel.Text = (p.Longitude.ToString("0.000000"))
                    GPSForm.LatitudeLabel.Text = (p.Latitude.ToString("0.000000"))

                Else
                    If ds.DeviceState = GpsServiceState.StartingUp Then
                        GPSForm.UTCTimeLabel.Text = ("Starting Up")
                        GPSForm.LongitudeLabel.Text = ("Starting Up")
                        GPSForm.LatitudeLabel.Text = ("Starting Up")


                    ElseIf ds.DeviceState = GpsServiceState.On Then
                        GPSForm.UTCTimeLabel.Text = ("Searching")
                        GPSForm.LongitudeLabel.Text = ("Searching")
                        GPSForm.LatitudeLabel.Text = ("Searching")

                    End If

                    ' Appends gpsCnt mod 4 dots as a progress sign: gpsCnt 6 adds two.
                    While ndx < (Me.gpsCnt Mod 4)
                        ndx = ndx + 1
                        GPSForm.LatitudeLabel.Text += ("."c)
                        GPSForm.LongitudeLabel.Text += ("."c)
                        GPSForm.UTCTimeLabel.Text += ("."c)

                    End While
                End If

            End If
        End If
        ReceivedString = ("")
        If receivingFiles Then

            Try

                ' Long transfers are moved to viewReceivedString in blocks of more than 10000
                ' characters, which keeps the working buffer short. quietTickCount restarts because
                ' data is still flowing.
                If keepReceivedString.Length > 10000 Then
                    viewReceivedString += (keepReceivedString)
                    FileForm.bytesReceived = FileForm.bytesReceived + keepReceivedString.Length
                    FileForm.SetFileLabel()
                    keepReceivedString = ""
                    keepReceivedStringLength = 0
                    quietTickCount = 0
                    Exit Sub
                End If
                ' Ends a file after more than 30 quiet ticks, about 3.2 seconds at 100 ms counted
                ' from the last growth.
                If (keepReceivedString.Length = keepReceivedStringLength) And (quietTickCount > 30) Then

                    viewReceivedString += keepReceivedString
                    ' Trimming changes only the byte count shown; the text handed on was copied
                    ' before trimming.
                    keepReceivedString = keepReceivedString.Trim(" ")
                    keepReceivedString = keepReceivedString.Trim(">")
                    keepReceivedString = keepReceivedString.Trim("*"c)
                    FileForm.bytesReceived = FileForm.bytesReceived + keepReceivedString.Length
                    FileForm.SetFileLabel()
                    If viewingFiles Then

                        ViewTheFile()
                        receivingFiles = False
                    Else

                        WriteFile(viewReceivedString)
                    End If
                    keepReceivedString = ""
                    FileForm.currentFileNo += 1
                    keepReceivedStringLength = 0
                    viewReceivedString = ""
                    quietTickCount = 0
                    Exit Sub
                End If
                If (keepReceivedStringLength = keepReceivedString.Length) Then

                    quietTickCount += 1
                    Exit Sub

                End If
                keepReceivedStringLength = keepReceivedString.Length
                quietTickCount = 0

            Catch ex As Exception

                HandleError(ex.Message, ex, TRACEONLY)
            End Try
        Else

            ' A buffer starting with the prompt '*>' is treated as a 2-character line of its own.
            indexOfNewline = keepReceivedString.IndexOf(Chr(13), 0)
            If keepReceivedString.StartsWith("*>") Then

                indexOfNewline = keepReceivedString.IndexOf("*>") + 2

            End If
            While (indexOfNewline > -1) And (keepReceivedString.Length > 0)

                HandleError(keepReceivedString, New System.Exception("No Error"), TRACEONLY)
                If (indexOfNewline <= keepReceivedString.Length) And (keepReceivedString.Length > 0) Then
                    ' Right after a keep-alive, the pass ends without consuming anything.
                    If sentKeepAlive Then
                        sentKeepAlive = False
                        Exit Sub
                    End If
                    keep = keepReceivedString.Substring(0, indexOfNewline)
                    keep = keep.Trim()

                    ' With a command pending, the buffer belongs to it, and the pass always ends
                    ' inside this block.
                    If commandsToExecute.Length > 0 Then
                        Try
                            If commandsToExecute.StartsWith("snapshot") Then
                                ' A snapshot waits for a data line; until one arrives, the pass
                                ' ends with the buffer kept.
                                If keepReceivedString.IndexOf("#DATA: ") <> -1 Then
                                    Dim addHeaderLine As Boolean = True
                                    Dim dr As DialogResult = DialogResult.Cancel
                                    commandsToExecute = ""
                                    TakeaSnapshot.Enabled = True
                                    TakeaSnapshotWithAnnotate.Enabled = True
                                    Dim ssFName As String = savedSettings.SnapshotFileLocation
                                    If (Not (savedSettings.SnapshotFileLocation = Nothing)) Then
                                        If (savedSettings.SnapshotFileLocation.Length > 0) Then
                                            ' addHeaderLine ends False when the file is missing or
                                            ' empty, and False is what puts the header in front of
                                            ' the row below.
                                            If (Not File.Exists(ssFName)) Then
                                                addHeaderLine = False
                                            Else
                                                Dim ssStream As FileStream

                                                ssStream = File.OpenRead(ssFName)
                                                If (ssStream.Length = 0) Then
                                                    addHeaderLine = False
                                                End If
                                                ssStream.Close()
                                            End If
                                            HandleError("Snapshot " + keepReceivedString, New System.Exception("No Error"), TRACEONLY)

                                            ' The row comes from the first line only: the marker
                                            ' is removed, date and time are recorded, and field 2
                                            ' is dropped when circ status is present.
                                            Dim snapshotTokens() As String = keep.Split(DATADELIMITER)
                                            snapshotTokens(0) = snapshotTokens(0).Replace("#DATA: ", "")
                                            snapshotTokens(0) = snapshotTokens(0).Trim()
                                            mantaDate = snapshotTokens(0)
                                            mantaTime = snapshotTokens(1)
                                            If circStatusIsPresent Then

                                                keep = snapshotTokens(0) + "," + snapshotTokens(1)
                                                Dim i As Int16 = 3
                                                While i < snapshotTokens.Length
                                                    keep += ("," + snapshotTokens(i))
                                                    i += 1
                                                End While
                                                keepReceivedString = keep

                                            Else
                                                keepReceivedString = String.Join(",", snapshotTokens)
                                            End If
                                        End If
                                        If annotateSnapshot Then
                                            ' The modal annotation dialog lets timer ticks run and
                                            ' change keepReceivedString, so the row is saved
                                            ' around it.
                                            Dim savedReceivedString As String = keepReceivedString
                                            dr = AnnotateForm.ShowDialog()
                                            keepReceivedString = savedReceivedString
                                        End If
                                    End If
                                    keepReceivedString = keepReceivedString.Replace(Chr(10), "")
                                    keepReceivedString = keepReceivedString.Replace(Chr(13), "")
                                    If (Not (addHeaderLine)) Then
                                        If gpsActive Then

                                            keepReceivedString = headerLine + "Annotation,UTC Time,Lat,Long" + vbCrLf + keepReceivedString
                                        Else
                                            keepReceivedString = headerLine + "Annotation" + vbCrLf + keepReceivedString
                                        End If
                                    End If

                                    Try
                                        myWriter = New StreamWriter(ssFName, True)

                                    Catch ex As Exception

                                        ' On a failed open the row is not written and the text
                                        ' built for it is dropped. OK queues "snapshot" again, so
                                        ' the next data line is tried. Cancel leaves the queue empty.
                                        CustomMessageBox.Line1 = "Access denied. Close the snapshot file if open."
                                        CustomMessageBox.Line2 = "Click OK to try again, or Cancel."
                                        CustomMessageBox.HelpText = ("The file may be in use by another program.  Or your logon may not be authorized to write to this file.")
                                        CustomMessageBox.autoClose = False
                                        If CustomMessageBox.ShowDialog = DialogResult.OK Then ' Try again
                                            commandsToExecute = "snapshot"
                                        End If
                                        keepReceivedString = ""
                                        Exit Sub
                                    End Try
                                    ' Row layout: data, then the annotation (empty unless the
                                    ' dialog returned OK), then UTC time, latitude and longitude
                                    ' when GPS is on.
                                    myWriter.Write(keepReceivedString + ",")
                                    If (dr = DialogResult.OK) Then
                                        myWriter.Write(AnnotateForm.annotation)

                                    End If
                                    myWriter.Write(",")

                                    If gpsActive Then
                                        myWriter.Write(GPSForm.UTCTimeLabel.Text + "," + GPSForm.LatitudeLabel.Text + "," + GPSForm.LongitudeLabel.Text)

                                    End If
                                    myWriter.Write(vbCrLf)
                                    myWriter.Flush()
                                    myWriter.Close()
                                    keepReceivedString = ""
                                    commandsToExecute = ""
                                    CustomMessageBox.autoClose = True
                                    CustomMessageBox.Line1 = "Snapshot taken successfully.  To check contents,"
                                    CustomMessageBox.Line2 = "use 'PDA->View Snapshot File'."
                                    CustomMessageBox.Show()
                                    Exit Sub
                                End If
                            Else

                                ' A '>' prompt marks the reply complete; the whole buffer goes to
                                ' ExecuteAsyncCommands and is then discarded.
                                If keepReceivedString.IndexOf(">"c) <> -1 Then
                                    ExecuteAsyncCommands(keepReceivedString)

                                    keepReceivedString = ""
                                    Exit Sub
                                ElseIf commandsToExecute.StartsWith("ver") Then
                                    HandleError("Rx " + keepReceivedString, New System.Exception("No Error"), TRACEONLY)
                                    ExecuteAsyncCommands(keepReceivedString)
                                    keepReceivedString = ""
                                    Exit Sub
                                End If
                                ' A '?' without '#TEXT' is taken as a rejected command: the buffer
                                ' is traced and the head is written again.
                                If (keepReceivedString.IndexOf("?"c) <> -1) And (keepReceivedString.IndexOf("#TEXT")) = -1 Then
                                    HandleError("Throwing away " + keepReceivedString, New System.Exception("No Error"), TRACEONLY)

                                    ' "*>" happens more than once or rarely for some commands
                                    If commandsToExecute.IndexOf("|") <> -1 Then

                                        SendSerialData(commandsToExecute.Substring(0, commandsToExecute.IndexOf("|")))

                                    ElseIf commandsToExecute.Length > 0 Then
                                        SendSerialData(commandsToExecute)
                                    End If


                                End If
                            End If
                            ' Any other partial reply stays buffered for the next tick.
                            Exit Sub
                        Catch ex As Exception
                            HandleError(ex.Message, ex, TRACEONLY)
                            keep = ""
                        End Try
                    End If


                    ' Without a pending command, a '?' line likewise leads to a trace, and to a
                    ' send if something is queued.
                    If (keepReceivedString.IndexOf("?"c) <> -1) And (keepReceivedString.IndexOf("#TEXT")) = -1 Then
                        HandleError("Throwing away " + keepReceivedString, New System.Exception("No Error"), TRACEONLY)

                        ' "*>" happens more than once or rarely for some commands
                        If commandsToExecute.IndexOf("|") <> -1 Then

                            SendSerialData(commandsToExecute.Substring(0, commandsToExecute.IndexOf("|")))

                        ElseIf commandsToExecute.Length > 0 Then
                            SendSerialData(commandsToExecute)
                        End If


                    Else
                        ' File dialogs: a line with 'uccess', or an unknown line, is cleared; ERR
                        ' shows the text and requests a new listing.
                        If fileFormShowing Or newMantaLogFormShowing Then
                            If keepReceivedString.IndexOf("uccess") <> -1 Then

                                keepReceivedString = ""
                            ElseIf keepReceivedString.IndexOf("ERR") <> -1 Then
                                HandleError("File Manager", New System.Exception("failed: " + keepReceivedString), SHOWMSG)
                                commandsToExecute = "dir"
                                SendSerialData(commandsToExecute)

                            Else
                                keepReceivedString = ""
                            End If
                        ElseIf bpFormShowing Then
                            ' Only the first line after the BP dialog asks for a value is passed
                            ' to it.
                            If SetBP.bpExpected Then
                                SetBP.SetBPTextBox(keepReceivedString.Substring(0, indexOfNewline))
                                SetBP.bpExpected = False
                            End If

                        ElseIf calibrationFormShowing Then
                            'parsing of calibration form data (#TEXT)

                            If keep.IndexOf("#DATA") <> -1 Then

                                ' The reading to graph is field 3 when circ status is present,
                                ' else field 2. If it does not convert, ',' is tried as the
                                ' decimal mark.
                                dataArray = keep.Split(DATADELIMITER)
                                Try
                                    If circStatusIsPresent Then
                                        Try
                                            CalibrateSubForm.AddValueToGraph(Convert.ToSingle(dataArray(3)))
                                        Catch
                                            Try
                                                CalibrateSubForm.AddValueToGraph(Convert.ToSingle(dataArray(3).Replace(".", ",")))
                                                commaForDecimal = True
                                            Catch exc As Exception
                                                HandleError(exc.Message, exc, TRACEONLY)
                                                keep = ""
                                            End Try
                                        End Try

                                    Else
                                        Try
                                            CalibrateSubForm.AddValueToGraph(Convert.ToSingle(dataArray(2)))

                                        Catch
                                            Try
                                                CalibrateSubForm.AddValueToGraph(Convert.ToSingle(dataArray(2).Replace(".", ",")))
                                                commaForDecimal = True

                                            Catch exc As Exception
                                                HandleError(exc.Message, exc, TRACEONLY)
                                                keep = ""

                                            End Try
                                        End Try

                                    End If

                                Catch exc1 As Exception
                                    HandleError(exc1.Message, exc1, TRACEONLY)
                                    keep = ""


                                End Try

                            ElseIf keep.IndexOf("#ERROR") <> -1 Then
                                ' An #ERROR line closes the calibration dialog and shows the text
                                ' after the marker.
                                Try

                                    CalibrateSubForm.Close()
                                    keep = keep.Replace("#ERROR:", "")
                                    MessageBox.Show(keep)
                                Catch exc As Exception
                                    HandleError(exc.Message, exc, TRACEONLY)
                                    keep = ""


                                End Try

                            ElseIf keep.IndexOf("#TEXT") <> -1 Then
                                Try
                                    CalibrateSubForm.SetTextBox(keep + vbCrLf)
                                Catch exc As Exception
                                    HandleError(exc.Message, exc, TRACEONLY)
                                    keep = ""
                                End Try
                            ElseIf keep.IndexOf("#OPTION") <> -1 Then
                                Try
                                    CalibrateSubForm.SetButtons(keepReceivedString)
                                Catch exc As Exception
                                    HandleError(exc.Message, exc, TRACEONLY)
                                    keep = ""
                                End Try
                            Else
                                ' Other lines go to the dialog text. 'Done' marks success and
                                ' 'Failed' reports failure.
                                CalibrateSubForm.SetTextBox(keep + vbCrLf)
                                CustomMessageBox.autoClose = True
                                CustomMessageBox.Line2 = ""
                                If keep.IndexOf("Done") <> -1 Then
                                    CalibrateSubForm.successfulYet = True
                                    CalibrateSubForm.SetTextBox("#TEXT: ")

                                    CustomMessageBox.Line1 = "Calibration Successful."
                                    CustomMessageBox.Show()

                                ElseIf keep.IndexOf("Failed") <> -1 Then

                                    CustomMessageBox.Line1 = "Calibration Failed."
                                    CustomMessageBox.Show()

                                End If

                            End If

                        Else

                            If keep.IndexOf("#DATA") <> -1 Then

                                ' Normal reading line: markers and '>' are stripped, leaving date,
                                ' time and the values.
                                keep = keep.Replace("#DATA:", "")
                                keep = keep.Replace("#DATA", "")
                                keep = keep.Replace(">", "")
                                keep = keep.Trim()
                                ' 7/17/2007,16:46.12,N/A,N/A,N/A,N/A,N/A,0.000,18.97,10.00,14.28,7.18,0.00,0.000,0.000,0.000,0.000
                                dataArray = keep.Split(DATADELIMITER)
                                mantaDate = dataArray(0)
                                mantaTime = dataArray(1)
                                ' With circ status, field 2 sets the circ label, where a value
                                ' starting with '0' means off, and is then dropped, so values
                                ' start at field 2 as for older versions.
                                If circStatusIsPresent Then

                                    If dataArray(2).StartsWith("0") Then
                                        TurnCirculatorOn.Text = ("Circ OFF")
                                        circulatorIsOn = False
                                    Else
                                        TurnCirculatorOn.Text = ("Circ ON")
                                        circulatorIsOn = True
                                    End If
                                    keep = dataArray(0) + "," + dataArray(1)
                                    Dim i As Int16 = 3
                                    While i < dataArray.Length
                                        keep += ("," + dataArray(i))
                                        i += 1
                                    End While
                                End If
                                If Not displayIsVertical Then
                                    Call AddToMainListViewItem(keep)
                                Else
                                    'Checks to see if the list view still needs to be initialized
                                    If parametersChanged Then
                                        ' After a parameter change the table restarts with its
                                        ' header row; value rows are added in the loop below.
                                        ListView1.Items.Clear()
                                        ListView1.Items.Add(New ListViewItem(New String() {"Parameter", "Value", "Average"}))
                                    End If
                                End If
                                If Graphs.IsGraphInitialized Then
                                    paramsChanged = True

                                    Dim average As Decimal = 0
                                    Dim fillNum As Integer
                                    Dim i As Integer = 0

                                    ' Drops date and time so the remaining fields line up with
                                    ' parameter indexes.
                                    While i < 2    'get rid of the date/time
                                        keep = keep.Substring(keep.IndexOf(Me.DATADELIMITER) + 1)
                                        i += 1
                                    End While

                                    ' One pass per parameter, taking the leading field off keep
                                    ' each time. The last field has no delimiter and ends the
                                    ' loop.
                                    For i = 0 To numberOfSensorParams
                                        '-----------------------------------------------------------------
                                        Try 'take the value
                                            If displayIsVertical Then

                                                Try 'taking the current reading for the i'th element in the array.

                                                    If keep.IndexOf(Me.DATADELIMITER) <> -1 Then

                                                        average = Convert.ToDecimal(keep.Substring(0, keep.IndexOf(Me.DATADELIMITER))) 'the current reading, averaged below
                                                    Else
                                                        average = Convert.ToDecimal(keep)
                                                    End If
                                                Catch
                                                    ' An unreadable value is stored as 0, since Nothing
                                                    ' is 0 for Decimal.
                                                    average = Nothing
                                                End Try
                                                'replace it with the average of previous readings if applicable. we push back the older values and push the newest value to the right most position
                                                Graphs.GraphArray(i).dataSet(Graphs.currentStart) = average
                                                ' The average covers the new value plus up to 10
                                                ' earlier ones. With currentStart 4 and the ring not
                                                ' yet full, slots 0 to 4 holding 1, 2, 3, 4 and 5
                                                ' average to 15 / 5 = 3.
                                                If (Graphs.currentStart > 0) Or (Graphs.graphArrayFull) Then 'let's take the average if the array contains at least 2 data points  
                                                    If Graphs.graphArrayFull Or (Graphs.currentStart > 10) Then  '(>10) the array size so that we take account of only fillNum previous and latest reading 
                                                        fillNum = 10
                                                    Else
                                                        fillNum = Graphs.currentStart
                                                    End If
                                                    For stepsBack As Integer = 1 To fillNum   'let's add the previous 10 readings (fillNum)and take the average
                                                        ' Steps before slot 0 wrap to the ring's end:
                                                        ' currentStart 2 and stepsBack 3 read slot
                                                        ' NUMOFPOINTS.
                                                        If (Graphs.currentStart - stepsBack) < 0 Then 'once the current pointer wraps around the array.. we are picking it up from the latest set
                                                            average += Graphs.GraphArray(i).dataSet(Graphs.GraphArray(0).NUMOFPOINTS + 1 + Graphs.currentStart - stepsBack)  'the ring holds NUMOFPOINTS + 1 slots
                                                        Else
                                                            average += Graphs.GraphArray(i).dataSet(Graphs.currentStart - stepsBack)
                                                        End If
                                                    Next
                                                    average /= (fillNum + 1)
                                                End If

                                                If keep.IndexOf(Me.DATADELIMITER) <> -1 Then

                                                    ' Rows are added only on the first line after a
                                                    ' change, so row i + 1 belongs to parameter i and
                                                    ' row 0 is the header.
                                                    If parametersChanged Then
                                                        'the very first time we read the param readings, we try to initialize the list view. its values are subsequently being chagned here
                                                        ListView1.Items.Add(New ListViewItem(New String() {Graphs.GraphArray(i).sensorTitle & ":", keep.Substring(0, keep.IndexOf(Me.DATADELIMITER)), average.ToString}))

                                                    Else
                                                        ListView1.Items(i + 1).SubItems(1).Text = keep.Substring(0, keep.IndexOf(Me.DATADELIMITER))
                                                        ' The average is cut to five characters: 18.97333
                                                        ' shows as 18.97.
                                                        If average.ToString.Length > 5 Then
                                                            ListView1.Items(i + 1).SubItems(2).Text = average.ToString.Substring(0, 5)
                                                        Else
                                                            ListView1.Items(i + 1).SubItems(2).Text = average.ToString
                                                        End If
                                                    End If
                                                    keep = keep.Substring(keep.IndexOf(Me.DATADELIMITER) + 1)

                                                Else

                                                    If parametersChanged Then
                                                        'the very first time we read the param readings, we try to initialize the list view. its values are subsequently being chagned here
                                                        ListView1.Items.Add(New ListViewItem(New String() {Graphs.GraphArray(i).sensorTitle & ":", keep, average.ToString}))

                                                    Else
                                                        ListView1.Items(i + 1).SubItems(1).Text = keep
                                                        If average.ToString.Length > 5 Then
                                                            ListView1.Items(i + 1).SubItems(2).Text = average.ToString.Substring(0, 5)
                                                        Else
                                                            ListView1.Items(i + 1).SubItems(2).Text = average.ToString
                                                        End If
                                                    End If
                                                    keep = ""

                                                    Exit For
                                                End If
                                            Else

                                                ' In the single-row view the values are only stored
                                                ' for the graphs, and no average is taken.
                                                If keep.IndexOf(Me.DATADELIMITER) <> -1 Then
                                                    Graphs.GraphArray(i).dataSet(Graphs.currentStart) = Convert.ToDecimal(keep.Substring(0, keep.IndexOf(Me.DATADELIMITER)))
                                                    keep = keep.Substring(keep.IndexOf(Me.DATADELIMITER) + 1)

                                                Else
                                                    Graphs.GraphArray(i).dataSet(Graphs.currentStart) = Convert.ToDecimal(keep)
                                                    keep = ""

                                                    Exit For
                                                End If
                                            End If
                                        Catch ex As Exception
                                            HandleError(ex.Message, ex, TRACEONLY)
                                            keep = ""
                                            Exit For
                                        End Try
                                        '------------------------------------------------------------------
                                    Next
                                    ' From the next line on, cells are updated in place.
                                    parametersChanged = False
                                    'Increment the graph's pointer and if it's gone past the # of data points, loop back to the beginning and set the flag that the array is full
                                    Graphs.currentStart += 1
                                    If Graphs.currentStart > Graphs.GraphArray(0).NUMOFPOINTS Then
                                        Graphs.graphArrayFull = True
                                        Graphs.currentStart = 0
                                    End If
                                End If


                                ' Automatic capture stores the raw line before any marker or circ
                                ' stripping; WriteToCaptureFile does its own cleanup.
                                If captureIsOn Then
                                    WriteToCaptureFile(keepReceivedString.Substring(0, indexOfNewline) + vbCrLf)
                                End If
                            End If

                        End If
                    End If
                    ' Removes the line and its CR: 'abc' CR 'def', with the CR at 3, drops 4
                    ' characters and leaves 'def'. For a leading '*>', three characters go.
                    If indexOfNewline <= keepReceivedString.Length And (keepReceivedString.Length > 0) Then
                        keepReceivedString = keepReceivedString.Remove(0, Math.Min(indexOfNewline + 1, keepReceivedString.Length))
                    End If

                    ' With no further CR, indexOfNewline is -1, the loop ends, and the partial
                    ' line waits for more bytes.
                    If keepReceivedString.Length > 0 Then
                        indexOfNewline = keepReceivedString.IndexOf(Chr(13), 0)
                    End If
                Else
                    keepReceivedString = ""
                End If
            End While

            ' Redraws once per pass, after all lines are in.
            If paramsChanged Then

                Graphs.RedrawGraphs()
                FileForm.RedrawGraphs()
                NewMantaLog.RedrawGraphs()
                ListView1.Update()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Queues the delete of a custom parameter; the reply branch shows the result and clears
    ''' customParamFormShowing. On cancel only scrolling is resumed.
    ''' </summary>
    Private Sub MenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem7.Click
        customParamFormShowing = True
        If DelCustomParameter.ShowDialog() = DialogResult.OK Then
            commandsToExecute = "delcustomparam " + DelCustomParameter.paramName + "|scroll -on"
            SendSerialData(commandsToExecute.Substring(0, commandsToExecute.IndexOf("|")))
        Else
            commandsToExecute = "scroll -on"
            SendSerialData(commandsToExecute)
        End If
    End Sub

    ''' <summary>
    ''' Queues creation of a custom parameter from a name and an equation; the reply branch reports
    ''' the result, and cancel only resumes scrolling.
    ''' </summary>
    Private Sub MenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
        customParamFormShowing = True
        If CustomParameter.ShowDialog() = DialogResult.OK Then
            commandsToExecute = "customparam " + CustomParameter.paramName + " " + CustomParameter.paramEquation + "|scroll -on"
            SendSerialData(commandsToExecute.Substring(0, commandsToExecute.IndexOf("|")))
        Else
            commandsToExecute = "scroll -on"
            SendSerialData(commandsToExecute)
        End If

    End Sub
#End Region

End Class
