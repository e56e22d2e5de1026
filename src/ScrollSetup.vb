''' <summary>
''' A dialog for choosing an interval string from a group of radio buttons or typing a custom one.
''' The caller sets Interval before showing it. Load selects the matching button by passing a
''' nameless RadioButton to the shared CheckedChanged handler. Each selection or edit updates
''' tempInterval, and only OK copies it into Interval.
''' </summary>
Public Class ScrollSetup
    ''' <summary>
    ''' Painted makes the size doubling run at most once per instance.
    ''' </summary>
    Dim Painted As Boolean
    Public Interval As String
    Public tempInterval As String

    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click
        Interval = tempInterval
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ScrollSetup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Doubling reaches only the form's controls and their direct children, not deeper nesting.
        If Not Painted And Main.myHeight = 800 Then
            Dim cont, cont2 As Control
            For Each cont In Me.Controls
                cont.Left *= 2
                cont.Top *= 2
                cont.Height *= 2
                cont.Width *= 2
                For Each cont2 In cont.Controls
                    cont2.Left *= 2
                    cont2.Top *= 2
                    cont2.Height *= 2
                    cont2.Width *= 2
                Next
            Next
            Painted = True
            Me.Refresh()
        End If
        ' A new RadioButton has an empty Name, which is how the handler tells this seeding call
        ' from a real click.
        Dim RB As New RadioButton
        RB.Text = Interval
        RB.Checked = True
        RadioButton_CheckedChanged(RB, Nothing)
    End Sub

    Private Sub RadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton1min.CheckedChanged, RadioButton15min.CheckedChanged, RadioButton1hour.CheckedChanged, RadioButton30min.CheckedChanged, RadioButton2min.CheckedChanged, RadioButton5min.CheckedChanged, RadioButton10min.CheckedChanged, RadioButtonCustom.CheckedChanged
        Dim RB As RadioButton = sender
        If RB.Name.Length = 0 Then
            For Each control As Control In GroupBox1.Controls
                Dim RB2 As RadioButton
                ' Controls that are not RadioButtons fail the cast and are skipped.
                Try
                    RB2 = control
                Catch ex As Exception
                    Continue For
                End Try
                If RB2.Text = Interval Then
                    ' Checking raises this handler again with a named sender, which sets
                    ' tempInterval.
                    RB2.Checked = True
                    Return
                End If
            Next
            ' No preset text matched, so the value goes into the custom box.
            TextBox1.Text = Interval
            RadioButtonCustom.Checked = True
        Else
            ' Skips the event raised for the button being unchecked.
            If RB.Checked Then
                RB.Focus()
                If RB.Equals(RadioButtonCustom) Then
                    tempInterval = TextBox1.Text
                    TextBox1.Enabled = True
                    TextBox1.Focus()
                Else
                    tempInterval = RB.Text
                    TextBox1.Enabled = False
                End If
            End If
        End If
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        ' Typing counts only while the custom option is selected.
        If TextBox1.Enabled Then tempInterval = TextBox1.Text
    End Sub
End Class
