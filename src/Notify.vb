''' <summary>
''' Shows a notice: SetLabel puts the text in Label1 and makes the form visible, and Button1 hides
''' it again. On first load, and only when Main.myHeight is 800, every control and each of its
''' direct children is rescaled from a 240x320 layout to Main.myWidth by Main.myHeight. Painted is
''' set once scaling finishes, so a later load skips it.
''' </summary>
Public Class Notify
    Inherits System.Windows.Forms.Form
    Private Painted As Boolean
    Public Sub SetLabel(ByVal notice As String)
        Label1.Text = notice
        Visible = True
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Visible = False
    End Sub

    Private Sub Notify_Load(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            If Not Painted And Main.myHeight = 800 Then
                For Each Ctl As Control In Controls
                    With Ctl
                        ' Integer properties take the rounded quotient: with myWidth 480, Left 10
                        ' becomes 20, and Top 33 becomes 82.5, which rounds to even, giving 82.
                        .Left = .Left * Main.myWidth / 240
                        .Top = .Top * Main.myHeight / 320
                        .Height = .Height * Main.myHeight / 320
                        .Width = .Width * Main.myWidth / 240
                    End With
                    ' Only one level of nesting is scaled, so grandchildren keep their original
                    ' geometry.
                    For Each ChildCtl As Control In Ctl.Controls
                        With ChildCtl
                            .Left = .Left * Main.myWidth / 240
                            .Top = .Top * Main.myHeight / 320
                            .Height = .Height * Main.myHeight / 320
                            .Width = .Width * Main.myWidth / 240
                        End With
                    Next
                    ' The cast depends on the control named ListView1 being a ListView; its column
                    ' widths follow the horizontal factor only.
                    If Ctl.Name = "ListView1" Then
                        With CType(Ctl, ListView)
                            For Each Column As ColumnHeader In .Columns
                                Column.Width = Column.Width * Main.myWidth / 240
                            Next
                        End With
                    End If
                Next
                Painted = True
                Refresh()
            End If
        Catch exc As Exception
            Main.HandleError(Name, exc, Main.LOGASEXC)
        End Try
    End Sub
End Class
