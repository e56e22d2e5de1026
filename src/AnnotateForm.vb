''' <summary>
''' Asks for a snapshot's annotation; annotation holds the text after OK.
''' </summary>
Public Class AnnotateForm
    Dim Painted As Boolean
    Public annotation As String = ""

    Private Sub AnnotateForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' When Main.myHeight is 800, each top-level control and its direct children get their
            ' position and size doubled, once. Painted stops a second load of the same instance
            ' from doubling them again. Controls nested deeper are not scaled.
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
            ' The box is cleared on every load so earlier text does not show. The annotation field
            ' keeps its last value until OK replaces it.
            TextBox1.Text = ""
            TextBox1.Focus()
        Catch ex As Exception
            Main.HandleError(Me.Name, ex, Main.LOGASEVENT)
        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' annotation changes only here, so after Cancel it still holds whatever the previous OK
        ' left, or the empty default.
        annotation = TextBox1.Text
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
