''' <summary>
''' Time and date for the Manta 2. Main reads Hour, Minute, Second, Year (two digits), Month
''' and Day after OK, or after Yes from "Sync to PC".
''' </summary>
Public Class DateTimeSet
    Dim Painted As Boolean

    ''' <summary>
    ''' The boxes are filled from the PC clock. Only the year is padded: Mod 100 with "00" keeps two
    ''' digits, so a year ending in 5 shows as 05.
    ''' </summary>
    Private Sub ShowPCTime()
        Dim pcTime As DateTime = DateTime.Now
        Hour.Text = pcTime.Hour.ToString()
        Minute.Text = pcTime.Minute.ToString()
        Second.Text = pcTime.Second.ToString()
        Year.Text = (pcTime.Year Mod 100).ToString("00")
        Month.Text = pcTime.Month.ToString()
        Day.Text = pcTime.Day.ToString()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub SyncButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SyncButton.Click
        ' The boxes are refilled at the moment of the click. Yes lets Main tell a sync apart from
        ' a time edited by hand and confirmed with OK.
        ShowPCTime()
        DialogResult = Windows.Forms.DialogResult.Yes
        Me.Close()
    End Sub

    Private Sub DateTimeSet_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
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

        ' Every load overwrites the boxes with the current PC time, so edits from an earlier
        ' opening never carry over.
        ShowPCTime()
    End Sub
End Class
