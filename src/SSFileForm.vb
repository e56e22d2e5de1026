' A Windows Forms dialog that lists data files in ListView1 and lets the user create, pick, view
' or delete one, storing a chosen or created path in Main.savedSettings.SnapshotFileLocation
' before closing. Rows are loaded through InitFileList and the AddToFileList overloads; the string
' overload splits a delimited record into the name and a second column. Each button handler acts
' on the selected rows, and viewing opens a ViewFile form. On load, when Main.myHeight is 800,
' controls are doubled in size once, guarded by Painted.
Option Strict On
Option Explicit On
Public Class SSFileForm
    ''' <summary>
    ''' Set to True after the first scaling pass so a later Load event does not double the controls
    ''' again.
    ''' </summary>
    Dim Painted As Boolean ' flag for one time redrawing of screen
    Public currentFileNo As Integer
    Public numberOfFiles As Integer
    Public alreadyShowing As Boolean
    Public Sub RedrawGraphs()
        ' ListView1.Update runs once per control here, before that control repaints.
        For Each ctl As Control In Me.Controls
            ListView1.Update()
            ctl.Refresh()
        Next
    End Sub

    Public Sub InitFileList()
        ListView1.Items.Clear()
        ListView1.Update()
    End Sub

    ''' <summary>
    ''' Adds a clone, so the caller's item stays free to be added elsewhere. The inner catch retries
    ''' the add once, and only a second failure is logged.
    ''' </summary>
    Public Sub AddToFileList(ByVal itemToAdd As ListViewItem)
        Try
            Try
                ListView1.Items.Add(CType(itemToAdd.Clone, ListViewItem))
            Catch ex As Exception
                ListView1.Items.Add(CType(itemToAdd.Clone, ListViewItem))
            End Try
        Catch ex As Exception
            Main.HandleError(ex.Message, ex, Main.LOGASEVENT)
        End Try
    End Sub
    Public Sub AddToFileList(ByVal filedetailsToAdd As String)
        Try
            Dim fileDetails As String()
            ' Only the first two fields are used. A record with fewer fields throws, and the error
            ' is logged, "dir" is sent over serial and the whole list is cleared.
            fileDetails = filedetailsToAdd.Split(Main.DATADELIMITER)
            Dim nextItemToAdd As New ListViewItem(New String() {fileDetails(0), fileDetails(1)})
            ListView1.Items.Add(nextItemToAdd)
        Catch ex As Exception
            Main.HandleError(ex.Message, ex, Main.LOGASEVENT)
            Main.SendSerialData("dir")
            ListView1.Items.Clear()
        Finally
        End Try
    End Sub
    Private Sub CreateNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            'show the Save File box to get the name of the data file to create

            SaveFileDialog1.Filter = "CSV Files (*.csv)|*.csv|All files (*.*)|*.*"
            SaveFileDialog1.FilterIndex = 0 'we always want to save a named file
            If SaveFileDialog1.ShowDialog = DialogResult.OK Then
                ' A full path is kept as given, and its export folder is everything before the
                ' last backslash or slash, so "\Storage\a.csv" gives "\Storage". A bare name is placed
                ' under "\My Documents".
                If SaveFileDialog1.FileName.LastIndexOfAny("\/".ToCharArray()) <> -1 Then
                    Main.savedSettings.SnapshotFileLocation = SaveFileDialog1.FileName
                    Main.savedSettings.exportFolderLocation = SaveFileDialog1.FileName.Substring(0, SaveFileDialog1.FileName.LastIndexOfAny("\/".ToCharArray()))
                Else
                    Main.savedSettings.SnapshotFileLocation = "\My Documents\" + SaveFileDialog1.FileName
                    Main.savedSettings.exportFolderLocation = "\My Documents"
                End If

                ' AppendOverwrite is placed 100 pixels left of and 100 below screen centre. Yes on
                ' it starts a confirm loop: Yes there deletes the file, while No shows
                ' AppendOverwrite again and No on that keeps the file. Any other first answer
                ' keeps the file as it is.
                If System.IO.File.Exists(Main.savedSettings.SnapshotFileLocation) Then
                    AppendOverwrite.Left = CInt(Screen.PrimaryScreen.Bounds.Width() / 2 - 100)
                    AppendOverwrite.Top = CInt(Screen.PrimaryScreen.Bounds.Height() / 2 + 100)
                    If AppendOverwrite.ShowDialog() = DialogResult.Yes Then
                        Dim dr As DialogResult = DialogResult.No
                        While dr = DialogResult.No
                            dr = MessageBox.Show("Delete file and start over with same filename?", "Overwrite file?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                            If dr = DialogResult.No Then
                                If AppendOverwrite.ShowDialog = DialogResult.No Then
                                    Exit While
                                End If
                            End If
                        End While
                        If dr = DialogResult.Yes Then
                            System.IO.File.Delete(Main.savedSettings.SnapshotFileLocation)
                        End If
                    End If
                End If
                ' Reached whenever a name was accepted, whatever was decided about an existing
                ' file.
                Me.Close()
            End If
        Catch ex As Exception

            Main.HandleError(Me.Name, ex, Main.LOGASEVENT)
        End Try
    End Sub
    ''' <summary>
    ''' Each selected row's first column is taken as a path and deleted after OK. The list itself is
    ''' not changed, since the form then closes.
    ''' </summary>
    Private Sub Delete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
        Try

            If MessageBox.Show("Are you Sure?", "Confirm File Delete.", MessageBoxButtons.OKCancel, _
        MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Cancel Then
                Exit Sub
            End If
            Dim i As Integer
            For Each i In ListView1.SelectedIndices
                Dim row As ListViewItem = ListView1.Items(i)
                System.IO.File.Delete(row.Text)
            Next
            ListView1.Focus()
            Me.Close()
        Catch ex As Exception
            Main.HandleError(Me.Name, ex, Main.LOGASEVENT)
        End Try
    End Sub

    ''' <summary>
    ''' Sends "empty &lt;name&gt;" over serial for each selected row and sets that row's second
    ''' column to "0" without waiting for a reply.
    ''' </summary>
    Private Sub Empty_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim i As Integer
            For Each i In ListView1.SelectedIndices
                Dim row As ListViewItem = ListView1.Items(i)
                Main.SendSerialData("empty " + row.Text)
                row.SubItems(1).Text = "0"
                ListView1.Update()
            Next
            ListView1.Focus()
        Catch ex As Exception
            Main.HandleError(Me.Name, ex, Main.LOGASEVENT)
        End Try
    End Sub
    Private Sub SelectToUse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click

        ' Only the first selected row is used when several are selected.
        If ListView1.SelectedIndices.Count = 0 Then
            MessageBox.Show("No Location Selected")
        Else
            Main.savedSettings.SnapshotFileLocation = ListView1.Items(ListView1.SelectedIndices(0)).SubItems(0).Text
            Me.Close()
        End If

    End Sub
    Private Sub ViewLocation_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' One ViewFile is shared by every selected row, so each pass retitles and refills the same
        ' form. A read failure is logged and ends the whole loop.
        Dim viewForm As New ViewFile
        Dim filename As String
        Dim File As String = ""
        Dim reader As System.IO.StreamReader
        For Each i As Integer In ListView1.SelectedIndices
            Dim row As ListViewItem = ListView1.Items(i)
            filename = row.Text
            Try
                ' For an empty name File keeps its earlier value, so the form shows the previous
                ' row's text or nothing.
                If filename.Length > 0 Then
                    reader = System.IO.File.OpenText(filename)
                    File = reader.ReadToEnd
                    ' Removing line feeds leaves carriage returns as the only line ends, which the
                    ' "#DATA" step below relies on.
                    File = File.Replace(Chr(10), "")
                    reader.Close()
                End If
            Catch ex As Exception
                Main.HandleError(Me.Name, ex, Main.LOGASEVENT)
                Exit Sub
            End Try
            viewForm.Visible = True
            ' The title is the text after the last backslash, so "\Storage\a.csv" gives "a.csv".
            If filename.IndexOf("\") <> -1 Then
                viewForm.Text = filename.Substring(filename.LastIndexOf("\") + 1)
            Else
                viewForm.Text = filename
            End If
            ' If "#DATA" appears anywhere, everything up to the first carriage return is dropped.
            ' For example, "#DATA\r1,2\r" becomes "1,2\r".
            If File.IndexOf("#DATA") <> -1 Then
                File = File.Substring(File.IndexOf(ChrW(13)) + 1)
            End If
            viewForm.FillListView(File)
            viewForm.Show()
        Next
    End Sub
    Private Sub SSFileForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Only direct children of each form control are scaled. Controls nested deeper keep their
        ' size.
        If Not Painted And Main.myHeight = 800 Then
            For Each ctl As Control In Me.Controls
                ctl.Left = ctl.Left * 2
                ctl.Top = ctl.Top * 2
                ctl.Height = ctl.Height * 2
                ctl.Width = ctl.Width * 2
                For Each subctl As Control In ctl.Controls
                    subctl.Left = subctl.Left * 2
                    subctl.Top = subctl.Top * 2
                    subctl.Height = subctl.Height * 2
                    subctl.Width = subctl.Width * 2
                Next
                If ctl.Name = "ListView1" Then
                    Dim tmpLV As ListView = CType(ctl, ListView)
                    For Each ch As ColumnHeader In tmpLV.Columns
                        ' Columns scale by myWidth/240, so with myWidth 480 a column 60 wide
                        ' becomes 120.
                        ch.Width = CInt(ch.Width * Main.myWidth / 240)
                    Next
                End If
            Next
            Painted = True
            Me.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Closes without changing any saved setting.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Me.Close()
    End Sub
End Class
