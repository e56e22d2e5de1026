''' <summary>
''' Asks for the name and equation of a new custom parameter; Main sends them with
''' "customparam" after OK.
''' </summary>
Public Class CustomParameter
    Dim Painted As Boolean
    Public paramName As String = ""
    Public paramEquation As String = ""

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Both values are copied only on OK and are not checked, so empty text can come back.
        ' Cancel keeps the earlier values.
        paramName = NameTextBox.Text
        paramEquation = EquationTextBox.Text
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub CustomParameter_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' At 800-pixel height each top-level control and its direct children are doubled once.
        ' Unlike most forms here, this load has no error handler.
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
            Me.Refresh()
        End If
    End Sub
End Class
