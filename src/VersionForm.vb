''' <summary>
''' Shows the probe's firmware version and serial number, which Main records from the replies
''' to "ver" and "sn".
''' </summary>
Public Class VersionForm
    ''' <summary>
    ''' Painted keeps the doubling from running a second time if Load fires again on this instance.
    ''' </summary>
    Dim Painted As Boolean
    Public versionString As String = ""
    Public serialNumberString As String = ""

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub VersionForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' When Main.myHeight is 800, every control and each of its direct children has its
        ' position and size doubled, so Left 10 and Width 50 become 20 and 100; controls nested
        ' deeper are not scaled.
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

        ' Both strings must be assigned before Load runs, for example before the form is shown.
        VersionLabel.Text = versionString
        SerialNumberLabel.Text = serialNumberString
    End Sub
End Class
