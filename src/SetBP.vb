''' <summary>
''' Keeps a barometric pressure box (mm/Hg) and an elevation box (feet) in step, converting each way
''' whenever either one is edited, and can request a pressure reading over the serial link. The
''' bpChanged and elevChanged flags stop the two TextChanged handlers from feeding each other. The
''' handler that writes the other box sets its own flag, so the other handler skips its conversion
''' and clears that flag. bpExpected is raised before a request is sent, and SetBPTextBox puts the
''' reply text into the pressure box.
''' </summary>
Public Class SetBP
    Dim Painted As Boolean
    Private bpChanged As Boolean = False
    Private elevChanged As Boolean = False
    Public bpExpected As Boolean = False

    Private Sub BPTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BPTextBox.TextChanged
        ' Sub to calculate elevation from barometric pressure
        ' As the drareno only reports 0-999 mm/Hg only 9 is added to as elevation in feet(x)= (0.027436-((.000752734-.0000015232*(760-y))^.5))/.000000761600
        Try
            ' A true elevChanged means this change was written by the elevation handler, so
            ' converting back would loop.
            If (BPTextBox.Text.Length > 0 And (Not elevChanged) And IsNumeric(BPTextBox.Text)) Then
                Dim pressure As Double
                Dim elevation As Double
                bpChanged = True
                ' The implicit String to Double conversion can throw InvalidCastException, which
                ' puts 0 in the elevation box.
                pressure = BPTextBox.Text
                ' Example: 760 gives a root of about 0.027436, so about 0 ft, while 700 gives
                ' about 2257 ft.
                elevation = (0.027436 - ((0.000752734 - 0.0000015232 * (760 - pressure)) ^ 0.5)) / 0.000000761600
                ELTextBox.Text = elevation
            End If
            ' The flag is cleared so that the next edit made by the user converts again.
            elevChanged = False
        Catch ex As InvalidCastException
            Main.HandleError(Name, ex, Main.LOGASEVENT)
            ELTextBox.Text = 0
        Catch ex As Exception
            Main.HandleError(Name, ex, Main.LOGASEXC)
        End Try
    End Sub

    Private Sub ELTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ELTextBox.TextChanged
        'Sub to calculate Barometric Pressure from Elevation
        'using the inverse of the formula above
        Try
            If (ELTextBox.Text.Length > 0 And (Not bpChanged) And IsNumeric(ELTextBox.Text)) Then
                Dim pressure As Double
                Dim elevation As Double
                elevChanged = True
                elevation = ELTextBox.Text
                ' Example: 2257 ft gives 1.94 - 61.92 + 760, about 700 mm/Hg, which matches the
                ' forward formula.
                pressure = (0.0000003808 * (elevation ^ 2)) - (0.027436 * elevation) + 760
                BPTextBox.Text = pressure.ToString
            End If
            ' This clears the flag left by the pressure handler after it wrote this box.
            bpChanged = False
        Catch ex As InvalidCastException
            Main.HandleError(Name, ex, Main.LOGASEVENT)
            BPTextBox.Text = 0
        Catch ex As Exception
            Main.HandleError(Name, ex, Main.LOGASEXC)
        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Sub for OK button
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Sub for cancel button
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub CheckBP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBP.Click
        ' Sub to get the barometric pressure from the M2
        Try

            ' The flag marks that a pressure reply is now awaited.
            bpExpected = True
            Main.SendSerialData("BP BP")
        Catch ex As Exception
            Main.HandleError(Name, ex, Main.LOGASEVENT)
        End Try
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Try
            ' The same request as CheckBP, but with a one-word command.
            bpExpected = True
            Main.SendSerialData("BP")
        Catch ex As Exception
            Main.HandleError(Name, ex, Main.LOGASEVENT)
        End Try
    End Sub

    Public Sub SetBPTextBox(ByVal value As String)
        If value.IndexOf("err") = -1 Then
            ' Example: "BP = 745" becomes "745", the text after the first "=".
            BPTextBox.Text = value.Substring(value.IndexOf("=") + 1).Trim
        Else
            ' For a reply containing "err", only the text after the last space is kept.
            BPTextBox.Text = (value.Substring(value.LastIndexOf(" ") + 1)).Trim
        End If
    End Sub

    Private Sub SetBP_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Painted keeps the doubling from being applied twice, and the scaling happens only when
        ' Main.myHeight is 800.
        If (Not Painted And Main.myHeight = 800) Then
            For Each ctl As Control In Me.Controls
                ' 266 -> 532 (2x)
                ' 166 -> 332 (2x)
                ctl.Left = ctl.Left * 2
                ctl.Top = ctl.Top * 2
                ctl.Height = ctl.Height * 2
                ctl.Width = ctl.Width * 2
                ' Only direct children are scaled, so deeper nested controls keep their size.
                For Each childCtl As Control In ctl.Controls
                    childCtl.Left = childCtl.Left * 2
                    childCtl.Top = childCtl.Top * 2
                    childCtl.Height = childCtl.Height * 2
                    childCtl.Width = childCtl.Width * 2
                Next
            Next
            Painted = True
            Me.Refresh()
        End If

        ' Asking the device for pressure is only possible when a depth sensor is present.
        If Main.hasDepthSensor Then
            CheckBP.Enabled = True
        Else
            CheckBP.Enabled = False
        End If
    End Sub

    Private Sub ElevationLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ElevationLabel.Click

    End Sub
End Class
