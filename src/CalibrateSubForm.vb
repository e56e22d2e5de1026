''' <summary>
''' Calibration of one parameter: sends "cal NAME" on load, shows the probe's #TEXT lines, a
''' graph of the live readings and one button per #OPTION choice.
''' </summary>
Public Class CalibrateSubForm
    Dim Painted As Boolean
    Public SensorType As String = ""
    Public successfulYet As Boolean = False
    ''' <summary>
    ''' MAXVALUES caps how many readings are kept and also fixes the horizontal step, so the trace
    ''' spans the full width only once 60 readings have arrived.
    ''' </summary>
    Private Const MAXVALUES As Integer = 60
    Private values As New System.Collections.Generic.List(Of Single)

    Private Sub CalibrateSubForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Top-level controls and their direct children are doubled once at 800-pixel height.
            ' Painted is also read later by SetButtons.
            If Not Painted And Main.myHeight = 800 Then
                For Each ctrl As Control In Me.Controls
                    ctrl.Left *= 2
                    ctrl.Top *= 2
                    ctrl.Height *= 2
                    ctrl.Width *= 2
                    For Each subcontrol As Control In ctrl.Controls
                        subcontrol.Left *= 2
                        subcontrol.Top *= 2
                        subcontrol.Height *= 2
                        subcontrol.Width *= 2
                    Next
                Next
                Painted = True
                Refresh()
            End If

            ' Every load starts fresh, dropping old text, buttons and readings before the command
            ' goes out, because the probe's replies refill them.
            Text = "Calibrate " & SensorType
            TextBox1.Text = ""
            ValueLabel.Text = ""
            ButtonPanel.Controls.Clear()
            values.Clear()
            GraphBox.Invalidate()
            ' The name is trimmed and its inner spaces become underscores, so " Temp C " sends
            ' "cal Temp_C".
            Main.SendSerialData("cal " & SensorType.Trim().Replace(" ", "_"))
        Catch ex As Exception
            Main.HandleError(Me.Name, ex, Main.LOGASEVENT)
        End Try
    End Sub

    Public Sub AddValueToGraph(ByVal value As Single)
        ' Older readings are dropped from the front, so the list is a sliding window of the newest
        ' 60. The label shows the raw latest value.
        values.Add(value)
        While values.Count > MAXVALUES
            values.RemoveAt(0)
        End While
        ValueLabel.Text = value.ToString()
        GraphBox.Invalidate()
    End Sub

    Private Sub GraphBox_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles GraphBox.Paint
        ' DrawLines needs two points, so nothing is drawn before the second reading.
        If values.Count < 2 Then Return
        Dim min As Single = values(0)
        Dim max As Single = values(0)
        For Each v As Single In values
            If v < min Then min = v
            If v > max Then max = v
        Next
        ' The vertical scale runs from the lowest to the highest kept reading. A flat trace would
        ' give a range of zero, so 1 is used and the line sits at the bottom.
        Dim range As Single = max - min
        If range = 0 Then range = 1
        Dim w As Single = GraphBox.ClientSize.Width - 1
        Dim h As Single = GraphBox.ClientSize.Height - 5
        Dim points(values.Count - 1) As PointF
        For i As Integer = 0 To values.Count - 1
            ' x steps by w/59 per reading. y is flipped so larger values sit higher, with a
            ' 2-pixel margin; for example, min 10, max 20 and h 95 put a value of 15 at y = 2 + 95
            ' - 47.5 = 49.5.
            points(i) = New PointF(i * w / (MAXVALUES - 1), 2 + h - (values(i) - min) * h / range)
        Next
        e.Graphics.DrawLines(Pens.Blue, points)
    End Sub

    Public Sub SetTextBox(ByVal text As String)
        ' Each "#TEXT:" marker is removed and one leading space dropped. The text is appended, not
        ' replaced, and the caret is moved to the end so the box scrolls to the newest line.
        text = text.Replace("#TEXT:", "")
        If text.StartsWith(" ") Then text = text.Substring(1)
        TextBox1.AppendText(text)
        TextBox1.SelectionStart = TextBox1.TextLength
        TextBox1.ScrollToCaret()
    End Sub

    Public Sub SetButtons(ByVal options As String)
        ' Only the first line after "#OPTION:" is used, split on commas. For example, "#OPTION:
        ' Low, High, Exit" plus a line break gives the buttons Low, High and Exit.
        Dim start As Integer = options.IndexOf("#OPTION:")
        If start <> -1 Then options = options.Substring(start + "#OPTION:".Length)
        Dim lineEnd As Integer = options.IndexOfAny(New Char() {Chr(13), Chr(10)})
        If lineEnd <> -1 Then options = options.Substring(0, lineEnd)
        Dim choices() As String = options.Split(","c)

        ButtonPanel.Controls.Clear()
        Dim scale As Integer = 1
        ' Painted shows whether the form was doubled, so gap and height double to match. The width
        ' comes from the panel, which is already scaled.
        If Painted Then scale = 2
        Dim gap As Integer = 4 * scale
        Dim perRow As Integer = 3
        ' Three equal buttons fill each row with four gaps between and around them.
        Dim bw As Integer = (ButtonPanel.ClientSize.Width - gap * (perRow + 1)) \ perRow
        Dim bh As Integer = 23 * scale
        For i As Integer = 0 To choices.Length - 1
            Dim b As New Button
            b.Text = choices(i).Trim()
            ' Only the last choice gets a True tag, which Choice_Click treats as leaving the
            ' calibration.
            b.Tag = (i = choices.Length - 1)
            b.Font = Button1.Font
            b.Size = New Size(bw, bh)
            ' Buttons run left to right and wrap after every third. The first row starts at the
            ' panel's top edge.
            b.Location = New Point(gap + (i Mod perRow) * (bw + gap), (i \ perRow) * (bh + gap))
            AddHandler b.Click, AddressOf Choice_Click
            ButtonPanel.Controls.Add(b)
        Next
    End Sub

    Private Sub Choice_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim b As Button = sender
            ' The button's trimmed text is sent back as the reply, so it must match what the probe
            ' offered.
            Main.SendSerialData(b.Text)
            ' The last choice is the probe's Exit.
            If CBool(b.Tag) Then
                DialogResult = Windows.Forms.DialogResult.Cancel
                Me.Close()
            End If
        Catch ex As Exception
            Main.HandleError(Me.Name, ex, Main.LOGASEVENT)
        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
