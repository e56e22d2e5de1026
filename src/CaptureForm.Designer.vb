<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CaptureForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Help = New System.Windows.Forms.Button
        Me.Cancel = New System.Windows.Forms.Button
        Me.OK = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.CaptureOff = New System.Windows.Forms.RadioButton
        Me.CaptureOn = New System.Windows.Forms.RadioButton
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.Label2 = New System.Windows.Forms.Label
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Help
        '
        Me.Help.Location = New System.Drawing.Point(162, 232)
        Me.Help.Name = "Help"
        Me.Help.Size = New System.Drawing.Size(75, 23)
        Me.Help.TabIndex = 10
        Me.Help.Text = "Help"
        '
        'Cancel
        '
        Me.Cancel.Location = New System.Drawing.Point(81, 232)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(75, 23)
        Me.Cancel.TabIndex = 9
        Me.Cancel.Text = "Cancel"
        '
        'OK
        '
        Me.OK.Location = New System.Drawing.Point(0, 232)
        Me.OK.Name = "OK"
        Me.OK.Size = New System.Drawing.Size(75, 23)
        Me.OK.TabIndex = 8
        Me.OK.Text = "OK"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.CaptureOff)
        Me.Panel1.Controls.Add(Me.CaptureOn)
        Me.Panel1.Location = New System.Drawing.Point(3, 127)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(213, 80)
        '
        'CaptureOff
        '
        Me.CaptureOff.Location = New System.Drawing.Point(6, 42)
        Me.CaptureOff.Name = "CaptureOff"
        Me.CaptureOff.Size = New System.Drawing.Size(100, 20)
        Me.CaptureOff.TabIndex = 1
        Me.CaptureOff.Text = "Off"
        '
        'CaptureOn
        '
        Me.CaptureOn.Location = New System.Drawing.Point(6, 16)
        Me.CaptureOn.Name = "CaptureOn"
        Me.CaptureOn.Size = New System.Drawing.Size(100, 20)
        Me.CaptureOn.TabIndex = 0
        Me.CaptureOn.Text = "On"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(4, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(233, 97)
        Me.Label2.Text = """Automatic Snapshot"" takes one line of data at every scroll interval, as if you h" & _
            "it the ""Snapshot"" button every time.  To change the Automatic Snapshot Interval, " & _
            "change the Scroll Interval."
        '
        'CaptureForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 294)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Help)
        Me.Controls.Add(Me.Cancel)
        Me.Controls.Add(Me.OK)
        Me.Name = "CaptureForm"
        Me.Text = "Automatic Snapshot"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Help As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents OK As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents CaptureOff As System.Windows.Forms.RadioButton
    Friend WithEvents CaptureOn As System.Windows.Forms.RadioButton
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
