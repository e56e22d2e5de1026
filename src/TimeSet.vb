''' <summary>
''' Lets the user pick a time in a dialog, starting from Main.timeToDisplay. On first load, when
''' Main.myHeight is 800, it doubles the position and size of the form's controls. The caption
''' decides whether the picker shows minutes or seconds. The OK and Cancel buttons set DialogResult
''' before closing, so ShowDialog returns that result.
''' </summary>
Public Class TimeSet
    ''' <summary>
    ''' This is set after scaling so that the doubling runs at most once per instance.
    ''' </summary>
    Dim Painted As Boolean
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Try
            DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        Try
            DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub TimeSet_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' For example, a control at Left 10 and Width 40 becomes Left 20 and Width 80. Only
            ' direct children and their children are scaled.
            If Painted = False And Main.myHeight = 800 Then

                For Each ctrl As Control In Me.Controls 'resize the form's controls and their subcontrols
                    ctrl.Left *= 2
                    ctrl.Top *= 2
                    ctrl.Height *= 2
                    ctrl.Width *= 2
                    ' Child coordinates are relative to their parent, so doubling them too keeps
                    ' them in proportion inside the enlarged parent.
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

            DateTimePicker1.Value = Main.timeToDisplay
            ' The test is case-sensitive. A caption containing "Log" gives the narrower HH:mm
            ' picker, and any other caption keeps seconds.
            If Text.IndexOf("Log") <> -1 Then
                Label1.Text = "HH:MM"
                DateTimePicker1.CustomFormat = "HH:mm"
                DateTimePicker1.Width = 75
            Else
                Label1.Text = "HH:MM:SS"
                DateTimePicker1.CustomFormat = "HH:mm:ss"
                DateTimePicker1.Width = 90
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
End Class
