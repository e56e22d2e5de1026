''' <summary>
''' Asks what to do with an existing file: Overwrite returns Yes, Append returns No.
''' </summary>
Public Class AppendOverwrite
    Dim Painted As Boolean

    Private Sub AppendOverwrite_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' At a 800-pixel height every top-level control and its direct children are doubled in
            ' place and size. Painted keeps a reload of this instance from scaling twice.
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
        Catch ex As Exception
            Main.HandleError(Me.Name, ex, Main.LOGASEVENT)
        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The caller decides from DialogResult alone, so this button only sets Yes (overwrite) and
        ' closes.
        DialogResult = Windows.Forms.DialogResult.Yes
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' No tells the caller to append to the existing file instead.
        DialogResult = Windows.Forms.DialogResult.No
        Me.Close()
    End Sub
End Class
