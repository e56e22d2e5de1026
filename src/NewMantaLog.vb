''' <summary>
''' Picks the probe's log file: an existing file from the list or a new name typed in.
''' </summary>
Public Class NewMantaLog
    Dim Painted As Boolean
    ''' <summary>
    ''' Set only on OK, trimmed. Cancel leaves its earlier value.
    ''' </summary>
    Public chosenFile As String

    ''' <summary>
    ''' Forces an immediate repaint of every control, bringing the list up to date before each one.
    ''' </summary>
    Public Sub RedrawGraphs()
        For Each ctl As Control In Me.Controls
            ListView1.Update()
            ctl.Refresh()
        Next
    End Sub

    Public Sub InitExistingFileList()
        ' Unlike FileForm.InitFileList, no selection is kept across a new listing.
        ListView1.Items.Clear()
        ListView1.Update()
    End Sub

    Public Sub AddToExistingFileList(ByVal itemToAdd As ListViewItem)
        Try
            Try
                ' A clone is added so the caller's item is not bound to this list. A failed add is
                ' retried once, then logged.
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
    Public Sub AddToExistingFileList(ByVal filedetailsToAdd As String)
        Try
            Dim fileDetails As String()
            ' The first two fields become the name and size columns. If the line has fewer, the
            ' list is cleared and "dir" asks the probe for a full new listing.
            fileDetails = filedetailsToAdd.Split(Main.DATADELIMITER)
            Dim nextItemToAdd As New ListViewItem(New String() {fileDetails(0), fileDetails(1)})
            ListView1.Items.Add(nextItemToAdd)
        Catch ex As Exception
            Main.HandleError(ex.Message, ex, Main.LOGASEVENT)
            Main.SendSerialData("dir")
            ListView1.Items.Clear()
        End Try
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        ' Picking a row copies its name into the box, where it can still be edited. Clearing the
        ' selection leaves the box as it is.
        If ListView1.SelectedItems.Count > 0 Then
            TextBox1.Text = ListView1.SelectedItems(0).Text
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Surrounding spaces are trimmed, but the name is not otherwise checked, so OK can return
        ' an empty name.
        chosenFile = TextBox1.Text.Trim()
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub NewMantaLog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Painted And Main.myHeight = 800 Then
            ' Controls and their direct children double at 800-pixel height. List columns scale by
            ' myWidth / 240, so 100 pixels becomes 200 at a width of 480.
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
    End Sub
End Class
