''' <summary>
''' Shows comma-separated text in ListView1 and can export the shown rows back to a CSV file.
''' FillListView skips leading lines up to the one holding the DATE header, builds twenty or more
''' columns from it and adds a capped number of rows, and AddToListView appends single rows
''' afterwards. Button1 asks for a file name, stores the name and folder in Main, and passes the
''' header and rows to Main.WriteFile. The form keeps Main.viewFileFormShowing in step with
''' activation and closing.
''' </summary>
Public Class ViewFile
    ''' <summary>
    ''' Set once ViewFile_Load has scaled the layout, so scaling is not applied a second time.
    ''' </summary>
    Dim Painted As Boolean
    ''' <summary>
    ''' Counts data rows added by FillListView for the 500 cap; AddToListView leaves it unchanged.
    ''' </summary>
    Public linesIndex As Integer = 0
    ''' <summary>
    ''' Trims whitespace, then '&gt;' and '*' from both ends, then CR/LF; for example "&gt; a,b*"
    ''' becomes the cells "a" and "b".
    ''' </summary>
    Public Sub AddToListView(ByVal contents As String)
        Try
            contents = contents.Trim
            Dim newline As String = contents
            newline = newline.Trim(">")
            newline = newline.Trim("*")
            newline = newline.Trim(">")
            newline = newline.Trim(Chr(10))
            newline = newline.Trim(Chr(13))
            newline = newline.Trim()
            Me.ListView1.Items.Add(New ListViewItem(newline.Split(",")))
        Catch ex As Exception
            Main.HandleError(ex.Message, ex, Main.TRACEONLY)
        End Try
    End Sub

    Public Sub FillListView(ByVal contents As String)
        Try
            Dim iDATE As Integer = -1
            linesIndex = 0
            'clear out data
            Me.ListView1.Clear()
            contents = contents.Trim()
            ' The appended CRLF ends the last line in a carriage return, because the row loop
            ' below only takes text followed by one.
            contents += vbCrLf
            If contents.IndexOf(Chr(13)) <> -1 Then
                iDATE = contents.IndexOf("DATE")
                ' Drops top lines until "DATE" sits at index 0 or 1 of the remaining text, where 1
                ' allows for the line feed left after cutting at a carriage return; if "DATE" is
                ' absent, IndexOf gives -1 and the first line is kept as the header.
                Do While iDATE > 1 And Not contents.IndexOf(Chr(13)) = -1
                    contents = contents.Substring(contents.IndexOf(Chr(13)) + 1)  'strip the first line out
                    iDATE = contents.IndexOf("DATE")
                Loop
                Dim line As String   '  extract next line
                If contents.IndexOf(Chr(13)) <> -1 Then
                    line = contents.Substring(0, contents.IndexOf(Chr(13)))
                    contents = contents.Substring(contents.IndexOf(Chr(13)) + 1)
                Else
                    line = contents
                    contents = ""
                End If
                If line.Length > 0 Then
                    'line is now the columns going across.
                    Dim columns As String() = line.Split(",")
                    Dim i As Integer = 0
                    ' Each header name becomes a column with underscores shown as spaces; widths
                    ' scale from 60 by Main.myWidth/240, so a myWidth of 480 gives 120.
                    Do While i < columns.Length
                        Dim colname As New ColumnHeader
                        columns(i) = columns(i).Trim()
                        colname.Text = columns(i)
                        colname.Text = colname.Text.Replace("_", " ")
                        Me.ListView1.Columns.Add(colname)
                        Me.ListView1.Columns(i).Width = 60
                        Me.ListView1.Columns(i).Width = Me.ListView1.Columns(i).Width * Main.myWidth / 240
                        i += 1
                    Loop
                    ' Pads with blank-titled columns up to twenty in total; a header with twenty
                    ' or more names gets no padding.
                    Do Until i >= 20
                        Dim colname As New ColumnHeader
                        colname.Text = " "
                        Me.ListView1.Columns.Add(colname)
                        Me.ListView1.Columns(i).Width = 60
                        Me.ListView1.Columns(i).Width = Me.ListView1.Columns(i).Width * Main.myWidth / 240
                        i += 1
                    Loop

                    Do Until (contents.IndexOf(Chr(13)) = -1)
                        Dim theLine As String = contents.Substring(0, contents.IndexOf(Chr(13)))
                        contents = contents.Substring(contents.IndexOf(Chr(13)) + 1)

                        ' Each line still starts with the line feed of the previous CRLF, which is
                        ' removed before splitting.
                        theLine = theLine.Trim(Chr(10))
                        theLine = theLine.Trim(Chr(13))
                        theLine = theLine.Trim()
                        Dim temp As String() = theLine.Split(",")
                        i = 0
                        ' linesIndex runs from 0 to 500 here, so at most 501 data rows are added,
                        ' then one "..." row, and reading stops.
                        If linesIndex <= 500 Then
                            Me.ListView1.Items.Add(New ListViewItem(temp))
                            linesIndex += 1
                        Else
                            Me.ListView1.Items.Add(New ListViewItem("..."))
                            Exit Do
                        End If


                    Loop
                End If
            End If
            Me.Focus()
        Catch ex As Exception
            Main.HandleError(ex.Message, ex, Main.TRACEONLY)
        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            Dim dr As DialogResult
            Dim contents As String = ""

            ' The form title without "Viewing " is offered as the default file name.
            Dim parsedFileName = Me.Text().Replace("Viewing ", "")
            If parsedFileName.Length > 0 Then
                parsedFileName = parsedFileName.Trim()
            End If
            SaveFileDialog1.Filter = "CSV Files (*.csv)|*.csv|All files (*.*)|*.*"
            SaveFileDialog1.FileName = parsedFileName & ".csv"
            SaveFileDialog1.FilterIndex = 0

            dr = SaveFileDialog1.ShowDialog
            ' On cancel, Main.stringOfFilesToGet is cleared and the cancel is only traced.
            If (dr = Windows.Forms.DialogResult.Cancel) Then
                Main.stringOfFilesToGet = ""
                Main.HandleError("ViewFile Button1 click", New Exception("ViewFile Canceled."), Main.TRACEONLY)
                Exit Sub
            End If
            'trim name down
            If (SaveFileDialog1.FileName.LastIndexOfAny("\/".ToCharArray()) <> -1) Then
                parsedFileName = SaveFileDialog1.FileName.Substring(SaveFileDialog1.FileName.LastIndexOfAny("\/".ToCharArray()) + 1)
            Else
                parsedFileName = SaveFileDialog1.FileName
            End If
            Main.stringOfFilesToGet = parsedFileName
            Main.savedFileName = parsedFileName
            Main.savedSettings.exportFolderLocation = SaveFileDialog1.FileName.Substring(0, SaveFileDialog1.FileName.LastIndexOfAny("\/".ToCharArray()))

            ' The padded blank columns are exported as well, so the header row carries their
            ' single-space titles.
            For i = 0 To Me.ListView1.Columns.Count - 1
                contents = contents & Me.ListView1.Columns(i).Text & ","
            Next
            If contents.Length > 0 Then
                contents = contents.Trim(",")
                contents = contents & vbCrLf
            End If
            For r = 0 To Me.ListView1.Items.Count - 1
                For s = 0 To Me.ListView1.Items(r).SubItems.Count - 1
                    contents = contents & Me.ListView1.Items(r).SubItems(s).Text & ","
                Next
                ' Trim(",") strips every trailing comma, so empty cells at the end of a row
                ' disappear along with their separators.
                contents = contents.Trim(",")
                contents = contents & vbCrLf
            Next
            Main.WriteFile(contents)
        Catch ex As Exception
            Main.HandleError(Me.Name, ex, Main.LOGASEVENT)
        End Try
    End Sub

    Private Sub ViewFile_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Main.viewFileFormShowing = True
    End Sub


    ''' <summary>
    ''' Clears the shared flag that Activated and Load set, then disposes the form, so it must be
    ''' recreated before it can be shown again.
    ''' </summary>
    Private Sub ViewFile_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Main.viewFileFormShowing = False
        Me.Dispose()
    End Sub

    Private Sub ViewFile_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus

    End Sub

    Private Sub ViewFile_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ctl As Control
        ' Scales every control, its direct children and the list view's columns from a 240 by 295
        ' layout to Main.myWidth by Main.myHeight, only once and only when myHeight is 800.
        If Me.Painted = False And Main.myHeight = 800 Then
            For Each ctl In Me.Controls
                ctl.Left = ctl.Left * Main.myWidth / 240
                ctl.Top = ctl.Top * Main.myHeight / 295
                ctl.Height = ctl.Height * Main.myHeight / 295
                ctl.Width = ctl.Width * Main.myWidth / 240
                Dim cctl As Control
                For Each cctl In ctl.Controls
                    cctl.Left = cctl.Left * Main.myWidth / 240
                    cctl.Top = cctl.Top * Main.myHeight / 295
                    cctl.Height = cctl.Height * Main.myHeight / 295
                    cctl.Width = cctl.Width * Main.myWidth / 240
                Next
                If (ctl.Name = "ListView1") Then
                    Dim lv As ListView = ctl
                    Dim col As ColumnHeader
                    For Each col In lv.Columns
                        col.Width = col.Width * Main.myWidth / 240
                    Next
                End If
            Next
            Painted = True
            Me.Refresh()
        End If
        If Me.Text.EndsWith("cal.log") Then
            Button1.Visible = False
        Else
            Button1.Visible = True
        End If

        Main.viewFileFormShowing = True
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        Me.Close()
    End Sub

    Private Sub ViewFile_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
    End Sub
End Class
