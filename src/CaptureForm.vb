''' <summary>
''' Dialog for turning capture on or off. It holds the choice in a local flag and copies it to
''' Main.captureIsOn only when OK is pressed, so Cancel leaves Main unchanged. On load it seeds the
''' flag and radio buttons from Main. When Main.myHeight is 800, it also scales its controls once
''' from a 240x320 layout.
''' </summary>
Public Class CaptureForm
    Dim Painted As Boolean
    Dim captureIsOn As Boolean = False
    Private Sub CaptureForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim nextControl As Control
        Dim nextSubControl As Control

        ' Painted keeps a reloaded instance from scaling twice; e.g. Left 10 with myWidth 480
        ' becomes 10*480/240 = 20.
        If Not Painted And Main.myHeight = 800 Then
            For Each nextControl In Me.Controls
                nextControl.Left = nextControl.Left * Main.myWidth / 240
                nextControl.Top = nextControl.Top * Main.myHeight / 320
                nextControl.Height = nextControl.Height * Main.myHeight / 320
                nextControl.Width = nextControl.Width * Main.myWidth / 240
                ' Only one level of nested controls is scaled.
                For Each nextSubControl In nextControl.Controls
                    nextSubControl.Left = nextSubControl.Left * Main.myWidth / 240
                    nextSubControl.Top = nextSubControl.Top * Main.myHeight / 320
                    nextSubControl.Height = nextSubControl.Height * Main.myHeight / 320
                    nextSubControl.Width = nextSubControl.Width * Main.myWidth / 240
                Next
                ' Column headers are not in Controls, so the ListView's column widths are scaled
                ' separately, by width only.
                If nextControl.Name = "ListView1" Then
                    Dim listView1 As ListView = CType(nextControl, ListView)
                    Dim header As ColumnHeader
                    For Each header In listView1.Columns
                        header.Width = header.Width * Main.myWidth / 240
                    Next
                End If

            Next
            Painted = True
            Me.Refresh()
        End If

        ' The flag is seeded before setting Checked, because Checked changes raise the handlers
        ' that overwrite it.
        captureIsOn = Main.captureIsOn

        If Main.captureIsOn Then
            CaptureOn.Checked = True
            CaptureOff.Checked = False
        Else
            CaptureOn.Checked = False
            CaptureOff.Checked = True
        End If

    End Sub

    Private Sub CaptureOn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CaptureOn.CheckedChanged
        captureIsOn = True
    End Sub

    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click
        ' This is the only place the choice is written back to Main.
        Main.captureIsOn = captureIsOn
        Me.Close()
    End Sub

    Private Sub CaptureOff_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CaptureOff.CheckedChanged
        captureIsOn = False
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
End Class
