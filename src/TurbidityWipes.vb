''' <summary>
''' Lets the user choose a wipe number and trigger a wipe at once. Numbered buttons share one
''' handler, which passes the button's caption to ColorCurrentButton. That method highlights the
''' matching controls, resets all others and stores the number in wipeNum. The wipe-now button sends
''' "wipe" through Main.SendSerialData straight away, whatever number is selected. OK and Cancel set
''' DialogResult and close.
''' </summary>
Public Class TurbidityWipes
    ''' <summary>
    ''' This holds the caption of the last selected number button and is unchanged until a control
    ''' matches.
    ''' </summary>
    Public wipeNum As String

    Private Sub WipeOneCycleNowButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WipeOneCycleNowButton.Click
        Try
            ' The failure is reported as an event through Main.HandleError.
            Main.SendSerialData("wipe")
        Catch ex As Exception
            Main.HandleError(Me.Name, ex, Main.LOGASEVENT)
        End Try
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub NumberButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click, Button2.Click, Button3.Click, Button4.Click, Button5.Click, Button6.Click
        ' The caption, such as "3", is used as the substring to look for in control names.
        ColorCurrentButton(CType(sender, Button).Text)
    End Sub

    Sub ColorCurrentButton(ByVal buttonText As String)
        Try
            For Each ctl As Control In Me.Controls
                ' Matches any control whose name contains buttonText. The width test spares
                ' Label1, 197 wide, when buttonText is "1". Every non-match is reset, including OK
                ' and Cancel.
                If ctl.Name.IndexOf(buttonText) <> -1 And ctl.Width < 100 Then
                    ' For example, with "3", Button3 is highlighted and Button1, Button2 and the
                    ' others are reset to transparent with black text.
                    wipeNum = buttonText
                    ctl.BackColor = Drawing.Color.DarkGray
                    ctl.ForeColor = Drawing.Color.LightGray
                Else
                    ctl.BackColor = Drawing.Color.Transparent
                    ctl.ForeColor = Drawing.Color.Black
                End If
                ctl.Refresh()
            Next
        Catch ex As Exception
            ' Failures here are passed with Main.TRACEONLY instead of the LOGASEVENT flag used for
            ' the wipe command.
            Main.HandleError(Me.Name, ex, Main.TRACEONLY)
        End Try

    End Sub

End Class
