''' <summary>
''' Manages the files on the Manta 2: export, view, delete and empty them. The list is filled by
''' Main's "dir" handler while the dialog is open.
''' </summary>
Public Class FileForm
    Dim Painted As Boolean
    ''' <summary>
    ''' currentFileNo and bytesReceived are changed from outside during a transfer and shown by
    ''' SetFileLabel.
    ''' </summary>
    Public currentFileNo As Integer
    Public bytesReceived As Integer
    Public exportAll As Boolean
    ''' <summary>
    ''' alreadyShowing limits the per-opening reset in the load event to one run.
    ''' </summary>
    Public alreadyShowing As Boolean
    Private numberOfFiles As Integer
    ''' <summary>
    ''' Keeps the selection by file name between InitFileList and ReselectFiles, since the rows
    ''' themselves are discarded.
    ''' </summary>
    Private selectedNames As New System.Collections.Generic.List(Of String)

    ''' <summary>
    ''' Forces an immediate repaint of every control, bringing the list up to date before each one.
    ''' </summary>
    Public Sub RedrawGraphs()
        For Each ctl As Control In Me.Controls
            ListView1.Update()
            ctl.Refresh()
        Next
    End Sub

    ''' <summary>
    ''' Clears the list, remembering the selected names for ReselectFiles.
    ''' </summary>
    Public Sub InitFileList()
        selectedNames.Clear()
        For Each item As ListViewItem In ListView1.Items
            If item.Selected Then
                selectedNames.Add(item.Text)
            End If
        Next
        ListView1.Items.Clear()
        ListView1.Update()
    End Sub

    Public Sub AddToFileList(ByVal itemToAdd As ListViewItem)
        Try
            Try
                ' A clone is added, so the caller's item never becomes part of this list. A failed
                ' add is tried once more before it is logged.
                ListView1.Items.Add(CType(itemToAdd.Clone, ListViewItem))
            Catch ex As Exception
                ListView1.Items.Add(CType(itemToAdd.Clone, ListViewItem))
            End Try
        Catch ex As Exception
            Main.HandleError(ex.Message, ex, Main.LOGASEVENT)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one "NAME,SIZE" line. A line with fewer fields asks the probe for a new listing.
    ''' </summary>
    Public Sub AddToFileList(ByVal filedetailsToAdd As String)
        Try
            Dim fileDetails As String()
            ' Only the first two fields become columns, and extra fields are ignored. On failure
            ' the rows already added are cleared, so the fresh listing does not duplicate them.
            fileDetails = filedetailsToAdd.Split(Main.DATADELIMITER)
            Dim nextItemToAdd As New ListViewItem(New String() {fileDetails(0), fileDetails(1)})
            ListView1.Items.Add(nextItemToAdd)
        Catch ex As Exception
            Main.HandleError(ex.Message, ex, Main.LOGASEVENT)
            Main.SendSerialData("dir")
            ListView1.Items.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' After a new listing, selects the rows selected before it, or every row when exportAll is set.
    ''' </summary>
    Public Sub ReselectFiles()
        For Each item As ListViewItem In ListView1.Items
            ' Matching is by exact file name. A name missing from the new listing simply stays
            ' unselected.
            item.Selected = exportAll OrElse selectedNames.Contains(item.Text)
        Next
    End Sub

    Public Sub SetFileLabel()
        ' During an export the label shows progress, for example "File 2 of 3, 512 bytes
        ' received". Afterwards it shows Done if any bytes were counted, and blank otherwise.
        If Main.receivingFiles AndAlso Main.stringOfFilesToGet <> "" Then
            Label1.Text = "File " + (currentFileNo + 1).ToString() + " of " + numberOfFiles.ToString() + ", " + bytesReceived.ToString() + " bytes received"
        ElseIf bytesReceived > 0 Then
            Label1.Text = "Done"
        Else
            Label1.Text = ""
        End If
        ' Refresh paints the label at once instead of waiting for the next paint message during
        ' the transfer.
        Label1.Refresh()
    End Sub

    Private Sub Export_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            If ListView1.SelectedItems.Count = 0 Then
                MessageBox.Show("No File Selected")
                Exit Sub
            End If
            ' Selected names are joined with single spaces, such as "A.CSV B.CSV". The count sets
            ' numberOfFiles for the label.
            Dim names As String = ""
            For Each item As ListViewItem In ListView1.SelectedItems
                names += item.Text + " "
            Next
            Main.stringOfFilesToGet = names.Trim()
            numberOfFiles = ListView1.SelectedItems.Count
            ' The flags are set before StartReceivingData so the transfer is handled as an export
            ' and not a view. The counters restart so the label begins at file 1 with 0 bytes.
            Main.receivingFiles = True
            Main.viewingFiles = False
            currentFileNo = 0
            bytesReceived = 0
            SetFileLabel()
            Main.StartReceivingData()
        Catch ex As Exception
            Main.HandleError(Me.Name, ex, Main.LOGASEVENT)
        End Try
    End Sub

    Private Sub View_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Try
            If ListView1.SelectedItems.Count = 0 Then
                MessageBox.Show("No File Selected")
                Exit Sub
            End If
            ' Only the first selected file is viewed. viewReceivedString is emptied before the
            ' transfer, so the view starts blank.
            Main.stringOfFilesToGet = ListView1.SelectedItems(0).Text
            numberOfFiles = 1
            currentFileNo = 0
            bytesReceived = 0
            Main.viewingFiles = True
            Main.receivingFiles = True
            Main.viewReceivedString = ""
            Main.StartReceivingData()
        Catch ex As Exception
            Main.HandleError(Me.Name, ex, Main.LOGASEVENT)
        End Try
    End Sub

    Private Sub Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Try
            If ListView1.SelectedItems.Count = 0 Then
                MessageBox.Show("No File Selected")
                Exit Sub
            End If
            If MessageBox.Show("Are you Sure?", "Confirm File Delete.", MessageBoxButtons.OKCancel, _
        MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Cancel Then
                Exit Sub
            End If
            ' The selected rows are copied first, because removing items changes SelectedItems
            ' while it is being walked.
            Dim rows As New System.Collections.Generic.List(Of ListViewItem)
            For Each item As ListViewItem In ListView1.SelectedItems
                rows.Add(item)
            Next
            For Each row As ListViewItem In rows
                ' Each file gets its own "delete NAME" command. Its row is removed locally without
                ' waiting for a reply.
                Main.SendSerialData("delete " + row.Text)
                ListView1.Items.Remove(row)
            Next
            ListView1.Update()
            ListView1.Focus()
        Catch ex As Exception
            Main.HandleError(Me.Name, ex, Main.LOGASEVENT)
        End Try
    End Sub

    Private Sub Empty_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Try
            Dim i As Integer
            ' Emptying keeps each selected row, sends "empty NAME" and shows its size as 0. There
            ' is no confirmation, and nothing happens when no row is selected.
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

    Private Sub Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Me.Close()
    End Sub

    Private Sub FileForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Painted And Main.myHeight = 800 Then
            ' Besides doubling controls, list columns scale by myWidth / 240; at a width of 480 a
            ' 100-pixel column becomes 200.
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
                        ch.Width = CInt(ch.Width * Main.myWidth / 240)
                    Next
                End If
            Next
            Painted = True
            Me.Refresh()
        End If
        ' Main clears alreadyShowing before each ShowDialog.
        If Not alreadyShowing Then
            ' This reset runs once per opening. The label restarts blank and, with exportAll,
            ' every listed row is selected.
            alreadyShowing = True
            bytesReceived = 0
            SetFileLabel()
            If exportAll Then
                ReselectFiles()
            End If
        End If
    End Sub
End Class
