''' <summary>
''' Two-line message. With autoClose it is a notice opened with Show() that closes itself after
''' about three seconds; otherwise a ShowDialog() that returns OK or Cancel.
''' </summary>
Public Class CustomMessageBox
    Dim Painted As Boolean
    Private autoCloseValue As Boolean = False

    ''' <summary>
    ''' Line1, Line2 and HelpText read and write the labels directly, so they can be set before the
    ''' form is shown.
    ''' </summary>
    Public Property Line1() As String
        Get
            Return Line1Label.Text
        End Get
        Set(ByVal value As String)
            Line1Label.Text = value
        End Set
    End Property

    Public Property Line2() As String
        Get
            Return Line2Label.Text
        End Get
        Set(ByVal value As String)
            Line2Label.Text = value
        End Set
    End Property

    Public Property HelpText() As String
        Get
            Return HelpLabel.Text
        End Get
        Set(ByVal value As String)
            HelpLabel.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Set autoClose before Show() for a self-closing notice, or leave it False for a dialog with
    ''' Cancel.
    ''' </summary>
    Public Property autoClose() As Boolean
        Get
            Return autoCloseValue
        End Get
        Set(ByVal value As Boolean)
            autoCloseValue = value
            ' A notice shown again while still visible gets its full time again.
            If Visible Then SetMode()
        End Set
    End Property

    ''' <summary>
    ''' A notice needs no Cancel button. The timer is stopped before it starts so each notice counts
    ''' from zero.
    ''' </summary>
    Private Sub SetMode()
        Button2.Visible = Not autoCloseValue
        CloseTimer.Enabled = False
        If autoCloseValue Then CloseTimer.Enabled = True
    End Sub

    Private Sub CustomMessageBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' At 800-pixel height the top-level controls and their direct children are doubled
            ' once per instance.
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
            ' SetMode runs on every load, so the mode chosen before Show or ShowDialog takes
            ' effect.
            SetMode()
        Catch ex As Exception
            Main.HandleError(Me.Name, ex, Main.LOGASEVENT)
        End Try
    End Sub

    Private Sub CloseTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloseTimer.Tick
        ' The timer is stopped first so it cannot fire again while the form closes. OK is
        ' reported, so an expired notice reads as acknowledged.
        CloseTimer.Enabled = False
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub CustomMessageBox_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Help text belongs to one message only.
        CloseTimer.Enabled = False
        HelpLabel.Text = ""
    End Sub
End Class
