' Probe stand-in: plays the water-quality probe (Manta 2) on one end of a socat pty pair, answering
' as the probe's serial conversation goes (the commands src/Main.vb sends and the replies it reads).
' Every answer is computed from the state folder and from what was sent; every change is written
' back to the state folder, and nothing is written elsewhere.
'
'   mono Probe.exe <pty path> <state folder>
'
' State folder (plain text; lines starting with # are comments):
'   info.txt      key=value: serial, version, bp, logging (on|off), logfile, loginterval (s),
'                 clockoffset (s added to this machine's clock), scrollinterval (s),
'                 scrolling (on|off, kept across a restart as the probe keeps it), circ (1|0),
'                 wipes, wipecycles (wipe cycles run), autooff
'   params.txt    NAME,UNITS,SENSOR,C|-,SCALE,STANDARDS   what the probe can measure; C = can be
'                 calibrated, SCALE = graph half-range, STANDARDS = space-separated calibration choices
'   sensors.txt   MODEL,SERIAL,TYPE,STATUS,SRF,PORT,FWVER
'   scrolled.txt  the scrolled parameters, one name a line, in display order
'   readings.txt  NAME,VALUE   the value each reading wobbles around (BP: the depth sensor's barometer)
'   custom.txt    NAME,EQUATION   custom parameters
'   files/        the probe's files: log files and CAL.LOG
Imports System.Collections.Generic
Imports System.Globalization
Imports System.IO
Imports System.Linq
Imports System.Text
Imports System.Threading

Module ProbeStandIn
    ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    ReadOnly Gate As New Object
    ReadOnly Info As New Dictionary(Of String, String)
    ReadOnly InfoKeys As New List(Of String)
    Dim stateDir As String
    Dim filesDir As String
    Dim port As FileStream
    Dim scrolling As Boolean
    Dim nextScroll, nextLog, nextCal As DateTime
    ''' <summary>The parameter being calibrated; Nothing outside calibration.</summary>
    Dim calParam As String

    Function Main(ByVal args As String()) As Integer
        If args.Length <> 2 Then
            Console.Error.WriteLine("usage: mono Probe.exe <pty path> <state folder>")
            Return 2
        End If
        stateDir = Path.GetFullPath(args(1))
        filesDir = Path.Combine(stateDir, "files")
        Directory.CreateDirectory(filesDir)
        For Each kv As String In "serial=00000000 version=2.31 bp=760.0 logging=off logfile=LOG01 loginterval=60 clockoffset=0 scrollinterval=5 scrolling=off circ=0 wipes=1 wipecycles=0 autooff=0".Split(" "c)
            InfoKeys.Add(kv.Split("="c)(0))
            Info(kv.Split("="c)(0)) = kv.Split("="c)(1)
        Next
        For Each row As String In Lines("info.txt")
            If row.IndexOf("=") > 0 Then SetInfo(row.Substring(0, row.IndexOf("=")).Trim(), row.Substring(row.IndexOf("=") + 1).Trim(), False)
        Next
        nextLog = DateTime.Now.AddSeconds(Num(Info("loginterval")))
        scrolling = Info("scrolling") = "on"
        Dim input As New FileStream(args(0), FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1)
        port = New FileStream(args(0), FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1)
        Dim ticker As New Thread(AddressOf Tick)
        ticker.IsBackground = True
        ticker.Start()
        Console.WriteLine("probe stand-in on " & args(0) & ", state " & stateDir)
        Dim line As New StringBuilder
        Dim buf(255) As Byte
        Try
            Do
                Dim n As Integer = input.Read(buf, 0, buf.Length)
                If n <= 0 Then Exit Do
                For i As Integer = 0 To n - 1
                    Dim c As Char = ChrW(buf(i))
                    If c = vbCr OrElse c = vbLf Then
                        If line.Length > 0 Then
                            SyncLock Gate
                                Handle(line.ToString().Trim())
                            End SyncLock
                        End If
                        line.Clear()
                    Else
                        line.Append(c)
                    End If
                Next
            Loop
        Catch ex As IOException
            Console.WriteLine("port closed: " & ex.Message)
        End Try
        Return 0
    End Function

    Sub Handle(ByVal cmd As String)
        If cmd = "" OrElse cmd.ToUpperInvariant() = "KEEPALIVE" Then Return
        Console.WriteLine("<< " & cmd)
        Dim words() As String = cmd.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim verb As String = words(0).ToLowerInvariant()
        Dim rest As String = cmd.Substring(words(0).Length).Trim()
        Dim flags() As String = words.Select(Function(w) w.ToLowerInvariant()).ToArray()
        If calParam IsNot Nothing Then
            If verb <> "scroll" AndAlso verb <> "scr" Then
                Calibrate(cmd)
                Return
            End If
            calParam = Nothing
        End If
        Select Case verb
            Case "ver" : Reply("Manta2 Eureka V" & Info("version"))
            Case "sn" : Reply("SN: " & Info("serial"))
            Case "gui" : Reply("gui " & If(flags.Contains("-off"), "off", "on"))
            Case "scroll", "scr" : Scroll(flags)
            Case "log" : Logging(words, flags)
            Case "dir"
                Dim out As New List(Of String)
                For Each f As String In Directory.GetFiles(filesDir).OrderBy(Function(x) x, StringComparer.Ordinal)
                    out.Add(Path.GetFileName(f) & "," & New FileInfo(f).Length)
                Next
                out.Add(If(out.Count = 0, "* no files", "* " & out.Count & " files"))
                Reply(out.ToArray())
            Case "p" : Parameters(rest.ToLowerInvariant())
            Case "si"
                Dim sensors As List(Of String) = Lines("sensors.txt")
                sensors.Insert(0, "Sensor Info:")
                If sensors.Count = 1 Then Reply("* no sensors") Else Reply(sensors.ToArray())
            Case "hdr" : Reply("Header:", String.Join(",", {"Date", "Time"}.Concat(Lines("scrolled.txt"))))
            Case "circ"
                If flags.Contains("-on") = flags.Contains("-off") Then Reply("?") : Return
                SetInfo("circ", If(flags.Contains("-on"), "1", "0"))
                Reply()
            Case "writeparameters"
                Dim names As List(Of String) = rest.Split(","c).Select(Function(s) s.Trim()).Where(Function(s) s <> "").ToList()
                Dim known As List(Of String) = Params().Select(Function(p) p(0)).Concat(Customs().Select(Function(c) c(0))).ToList()
                Dim unknown As String = names.FirstOrDefault(Function(s) Not known.Contains(s))
                If names.Count = 0 Then
                    Reply("ERR: no parameters given")
                ElseIf unknown IsNot Nothing Then
                    Reply("ERR: unknown parameter " & unknown)
                Else
                    WriteLines("scrolled.txt", names.Distinct())
                    Reply("ok")
                End If
            Case "wconfig" : Reply("OK")
            Case "time", "date" : SetClock(verb, words)
            Case "bp" : Pressure(rest)
            Case "customparam"
                If words.Length < 3 Then
                    Reply("ERR: usage customparam NAME EQUATION")
                ElseIf words(1).Contains(",") OrElse Params().Any(Function(p) p(0) = words(1)) OrElse Customs().Any(Function(c) c(0) = words(1)) Then
                    Reply("ERR: name " & words(1) & " not usable")
                Else
                    WriteLines("custom.txt", Lines("custom.txt").Concat({words(1) & "," & rest.Substring(words(1).Length).Trim()}))
                    Reply("Param created")
                End If
            Case "delcustomparam"
                If words.Length = 2 AndAlso Customs().Any(Function(c) c(0) = words(1)) Then
                    WriteLines("custom.txt", Lines("custom.txt").Where(Function(l) l.Split(","c)(0) <> words(1)))
                    WriteLines("scrolled.txt", Lines("scrolled.txt").Where(Function(l) l <> words(1)))
                    Reply("Param deleted")
                Else
                    Reply("ERR: no custom parameter " & rest)
                End If
            Case "delete", "empty"
                Dim f As String = FindFile(rest)
                If f Is Nothing Then
                    Reply("ERR: no such file")
                Else
                    If verb = "delete" Then File.Delete(f) Else File.WriteAllText(f, "")
                    Reply("Success")
                End If
            Case "getfile"
                Dim f As String = FindFile(rest)
                If f Is Nothing Then
                    Send("ERR: no such file" & vbCrLf)
                Else
                    Dim text As String = File.ReadAllText(f).Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
                    If text <> "" AndAlso Not text.EndsWith(vbCrLf) Then text &= vbCrLf
                    Send("File " & Path.GetFileName(f) & vbCrLf & text)
                End If
            Case "wipe" : SetInfo("wipecycles", (CInt(Num(Info("wipecycles"))) + 1).ToString()) : Reply()
            Case "setwipe"
                If words.Length = 2 AndAlso Num(words(1)) >= 1 AndAlso Num(words(1)) <= 6 Then SetInfo("wipes", CInt(Num(words(1))).ToString()) : Reply() Else Reply("ERR: wipes per cycle 1 to 6")
            Case "auto-off"
                If words.Length = 2 AndAlso Num(words(1)) >= 0 Then SetInfo("autooff", CInt(Num(words(1))).ToString()) : Reply() Else Reply("?")
            Case "cal" : StartCalibration(rest)
            Case Else : Reply("?")
        End Select
    End Sub

    Sub Scroll(ByVal flags() As String)
        Dim t As Integer = Array.IndexOf(flags, "-t")
        Dim isOn As Boolean = flags.Contains("-on")
        Dim isOff As Boolean = flags.Contains("-off")
        If (isOn AndAlso isOff) OrElse (Not isOn AndAlso Not isOff AndAlso t < 0) Then Reply("?") : Return
        If t >= 0 Then
            If t + 1 >= flags.Length OrElse Num(flags(t + 1)) < 1 Then Reply("?") : Return
            SetInfo("scrollinterval", CInt(Num(flags(t + 1))).ToString())
        End If
        If isOn Or isOff Then
            scrolling = isOn
            SetInfo("scrolling", If(isOn, "on", "off"))
        End If
        nextScroll = DateTime.Now.AddSeconds(1)
        Reply()
    End Sub

    Sub Logging(ByVal words() As String, ByVal flags() As String)
        Dim f As Integer = Array.IndexOf(flags, "-f")
        Dim i As Integer = Array.IndexOf(flags, "-i")
        If f >= 0 Then
            Dim name As String = If(f + 1 < words.Length, words(f + 1), "")
            If name = "" OrElse name.IndexOfAny(New Char() {","c, """"c, "/"c, "\"c}) >= 0 OrElse name.StartsWith(".") Then Reply("ERR: bad file name") : Return
            SetInfo("logfile", name)
        End If
        If i >= 0 Then
            If i + 1 >= flags.Length OrElse Num(flags(i + 1)) < 1 Then Reply("ERR: bad interval") : Return
            SetInfo("loginterval", CInt(Num(flags(i + 1))).ToString())
        End If
        If flags.Contains("-on") Then
            SetInfo("logging", "on")
            AppendRow(Info("logfile"), DataHeader(), Nothing)
        ElseIf flags.Contains("-off") Then
            SetInfo("logging", "off")
        End If
        nextLog = DateTime.Now.AddSeconds(Num(Info("loginterval")))
        Reply(String.Format("logging {0}, file ""{1}"" every {2} seconds", Info("logging"), Info("logfile"), Info("loginterval")))
    End Sub

    Sub Parameters(ByVal rest As String)
        Select Case rest
            Case ""
                Dim out As New List(Of String)
                For Each name As String In Lines("scrolled.txt")
                    Dim p() As String = Params().FirstOrDefault(Function(x) x(0) = name)
                    out.Add(If(p Is Nothing, name & ",custom,10", p(0) & "," & p(1) & "," & p(4)))
                Next
                If out.Count = 0 Then Reply("* no parameters") Else Reply(out.ToArray())
            Case "-l"
                Reply(Params().Select(Function(p) String.Join(",", p.Take(4))).Concat(Customs().Select(Function(c) c(0) & " custom")).ToArray())
            Case "-del -all"
                WriteLines("scrolled.txt", New String() {})
                Reply()
            Case Else
                Reply("?")
        End Select
    End Sub

    Sub SetClock(ByVal verb As String, ByVal words() As String)
        Dim now As DateTime = ProbeNow()
        Try
            Dim a As Integer = CInt(Num(words(1))), b As Integer = CInt(Num(words(2))), c As Integer = CInt(Num(words(3)))
            Dim clock As DateTime = If(verb = "time", now.Date.Add(New TimeSpan(a, b, c)), New DateTime(a, b, c).Add(now.TimeOfDay))
            If verb = "time" AndAlso (a > 23 OrElse b > 59 OrElse c > 59) Then Throw New ArgumentException()
            SetInfo("clockoffset", Math.Round((clock - DateTime.Now).TotalSeconds).ToString(Inv))
            Reply()
        Catch ex As Exception
            Reply("ERR: usage " & If(verb = "time", "time H M S", "date YYYY M D"))
        End Try
    End Sub

    Sub Pressure(ByVal rest As String)
        If rest = "" Then
            Reply("BP = " & Info("bp"))
        ElseIf rest.ToUpperInvariant() = "BP" Then
            Dim hasDepth As Boolean = Lines("sensors.txt").Any(Function(s) s.Split(","c)(0) = "DPTH")
            Dim v As String = Reading("BP", Nothing)
            If Not hasDepth OrElse v = "N/A" Then
                Reply("BP err: no depth sensor reading")
            Else
                Reply("BP = " & v)
            End If
        ElseIf Not Double.IsNaN(Num(rest)) AndAlso Num(rest) > 0 Then
            SetInfo("bp", Num(rest).ToString("0.0", Inv))
            Reply()
        Else
            Reply("?")
        End If
    End Sub

    Sub StartCalibration(ByVal name As String)
        Dim p() As String = Params().FirstOrDefault(Function(x) x(0) = name)
        If p Is Nothing Then
            Reply("#ERROR: " & If(Customs().Any(Function(c) c(0) = name), name & " cannot be calibrated", "no parameter " & name))
        ElseIf p(3) <> "C" Then
            Reply("#ERROR: " & name & " cannot be calibrated")
        Else
            calParam = name
            scrolling = False
            SetInfo("logging", "off")
            Dim standards() As String = If(p.Length > 5, p(5), "").Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            Send("#TEXT: Calibrating " & name & " (" & p(1) & ")" & vbCrLf &
                 "#TEXT: Put the sensor in a standard and wait for the reading to settle," & vbCrLf &
                 "#TEXT: then choose the standard's value." & vbCrLf &
                 "#OPTION: " & String.Join(",", standards.Concat({"Exit"})) & vbCrLf)
            nextCal = DateTime.Now.AddSeconds(1)
        End If
    End Sub

    Sub Calibrate(ByVal choice As String)
        If choice.ToLowerInvariant() = "exit" Then
            calParam = Nothing
            Reply()
            Return
        End If
        Dim standard As Double = Num(choice)
        If Double.IsNaN(standard) Then Reply("Calibration Failed") : Return
        Dim measured As String = Reading(calParam, Nothing)
        If measured = "N/A" Then Reply("Calibration Failed") : Return
        Dim offset As Double = standard - Num(measured)
        AppendRow("CAL.LOG", "DATE,TIME,PARAMETER,STANDARD,READING,OFFSET",
                  Stamp() & "," & calParam & "," & choice & "," & measured & "," & offset.ToString(Decimals(measured), Inv))
        Dim name As String = calParam
        WriteLines("readings.txt", Lines("readings.txt").Select(Function(l) If(l.Split(","c)(0) = name,
            name & "," & (Num(l.Split(","c)(1)) + offset).ToString(Decimals(l.Split(","c)(1)), Inv), l)))
        calParam = Nothing
        Reply("Calibration Done")
    End Sub

    ''' <summary>Once a second: a calibration reading, a scrolled data line, a log row when due.</summary>
    Sub Tick()
        Do
            Thread.Sleep(200)
            Try
                TickOnce()
            Catch ex As IOException
                Console.WriteLine("port closed: " & ex.Message)
                Environment.Exit(0)
            End Try
        Loop
    End Sub

    Sub TickOnce()
        SyncLock Gate
            Dim now As DateTime = DateTime.Now
            If calParam IsNot Nothing AndAlso now >= nextCal Then
                Send("#DATA: " & Stamp() & "," & Circ() & Reading(calParam, Nothing) & vbCrLf)
                nextCal = now.AddSeconds(1)
            ElseIf calParam Is Nothing AndAlso scrolling AndAlso now >= nextScroll Then
                Send("#DATA: " & Stamp() & "," & Circ() & Values() & vbCrLf)
                nextScroll = nextScroll.AddSeconds(Num(Info("scrollinterval")))
                If nextScroll < now Then nextScroll = now.AddSeconds(Num(Info("scrollinterval")))
            End If
            If Info("logging") = "on" AndAlso now >= nextLog Then
                AppendRow(Info("logfile"), DataHeader(), Stamp() & "," & Values())
                nextLog = now.AddSeconds(Num(Info("loginterval")))
            End If
        End SyncLock
    End Sub

    Function DataHeader() As String
        Return String.Join(",", {"DATE", "TIME"}.Concat(Lines("scrolled.txt")))
    End Function

    Function Values() As String
        Dim p As List(Of String()) = Params()
        Return String.Join(",", Lines("scrolled.txt").Select(Function(n) Reading(n, p)))
    End Function

    ''' <summary>The live value of a reading: its stored value plus a slow sine wobble of a tenth of
    ''' the parameter's graph half-range, in the stored value's decimals; N/A with no stored value.</summary>
    Function Reading(ByVal name As String, ByVal p As List(Of String())) As String
        Dim row As String = Lines("readings.txt").FirstOrDefault(Function(l) l.Split(","c)(0) = name)
        If row Is Nothing OrElse row.Split(","c).Length < 2 Then Return "N/A"
        Dim stored As String = row.Split(","c)(1).Trim()
        Dim value As Double = Num(stored)
        If Double.IsNaN(value) Then Return "N/A"
        Dim param() As String = If(p, Params()).FirstOrDefault(Function(x) x(0) = name)
        Dim amplitude As Double = If(param IsNot Nothing AndAlso param.Length > 4 AndAlso Not Double.IsNaN(Num(param(4))), Num(param(4)) / 10, 0.5)
        Dim phase As Double = name.Sum(Function(ch) AscW(ch)) Mod 360
        Dim t As Double = (DateTime.UtcNow - New DateTime(2000, 1, 1)).TotalSeconds
        Return (value + amplitude * Math.Sin(2 * Math.PI * t / 60 + phase)).ToString(Decimals(stored), Inv)
    End Function

    Function Decimals(ByVal stored As String) As String
        Dim dot As Integer = stored.IndexOf(".")
        Return If(dot < 0, "0", "0." & New String("0"c, stored.Length - dot - 1))
    End Function

    Function ProbeNow() As DateTime
        Return DateTime.Now.AddSeconds(Num(Info("clockoffset")))
    End Function

    ''' <summary>The circulator field and its comma; versions before 2.2 send none.</summary>
    Function Circ() As String
        Return If(Num(Info("version")) >= 2.2, Info("circ") & ",", "")
    End Function

    Function Stamp() As String
        Return ProbeNow().ToString("MM/dd/yyyy,HH:mm:ss", Inv)
    End Function

    ''' <summary>Appends a row to a probe file, writing the header first when the file is missing or empty.</summary>
    Sub AppendRow(ByVal name As String, ByVal header As String, ByVal row As String)
        Dim f As String = If(FindFile(name), Path.Combine(filesDir, name))
        Dim text As String = ""
        If Not File.Exists(f) OrElse New FileInfo(f).Length = 0 Then text = header & vbLf
        If row IsNot Nothing Then text &= row & vbLf
        File.AppendAllText(f, text)
    End Sub

    Function FindFile(ByVal name As String) As String
        Return Directory.GetFiles(filesDir).FirstOrDefault(Function(f) String.Equals(Path.GetFileName(f), name.Trim(), StringComparison.OrdinalIgnoreCase))
    End Function

    Function Params() As List(Of String())
        Return Lines("params.txt").Select(Function(l) l.Split(","c).Select(Function(s) s.Trim()).ToArray()).Where(Function(a) a.Length >= 5).ToList()
    End Function

    Function Customs() As List(Of String())
        Return Lines("custom.txt").Select(Function(l) l.Split(New Char() {","c}, 2)).ToList()
    End Function

    Function Lines(ByVal name As String) As List(Of String)
        Dim f As String = Path.Combine(stateDir, name)
        If Not File.Exists(f) Then Return New List(Of String)
        Return File.ReadAllLines(f).Select(Function(l) l.Trim()).Where(Function(l) l <> "" AndAlso Not l.StartsWith("#")).ToList()
    End Function

    Sub WriteLines(ByVal name As String, ByVal content As IEnumerable(Of String))
        File.WriteAllLines(Path.Combine(stateDir, name), content.ToArray())
    End Sub

    Sub SetInfo(ByVal key As String, ByVal value As String, Optional ByVal save As Boolean = True)
        If Not InfoKeys.Contains(key) Then InfoKeys.Add(key)
        Info(key) = value
        If save Then WriteLines("info.txt", InfoKeys.Select(Function(k) k & "=" & Info(k)))
    End Sub

    Function Num(ByVal s As String) As Double
        Dim d As Double
        If Double.TryParse(s, NumberStyles.Float, Inv, d) Then Return d
        Return Double.NaN
    End Function

    ''' <summary>A reply: each line ends CR LF (no lines: a bare CR LF), then the prompt with no line end.</summary>
    Sub Reply(ByVal ParamArray replyLines() As String)
        Send(If(replyLines.Length = 0, vbCrLf, String.Concat(replyLines.Select(Function(l) l & vbCrLf))) & ">")
    End Sub

    Sub Send(ByVal text As String)
        Dim bytes() As Byte = Encoding.ASCII.GetBytes(text)
        port.Write(bytes, 0, bytes.Length)
        port.Flush()
    End Sub
End Module
