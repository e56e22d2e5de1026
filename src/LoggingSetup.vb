''' <summary>
''' Edits the log file name and logging interval. Main fills LogFile and Interval before
''' ShowDialog and reads them back after OK.
''' </summary>
Public Class LoggingSetup
    Dim Painted As Boolean
    Public LogFile As String
    Public Interval As String

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The fields change only here; Cancel keeps them.
        LogFile = LogFileTextBox.Text
        Interval = IntervalTextBox.Text
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub LoggingSetup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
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

        LogFileTextBox.Text = LogFile
        IntervalTextBox.Text = Interval
    End Sub
End Class
