<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ScrollSetup
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.RadioButtonCustom = New System.Windows.Forms.RadioButton
        Me.RadioButton1min = New System.Windows.Forms.RadioButton
        Me.RadioButton2min = New System.Windows.Forms.RadioButton
        Me.RadioButton5min = New System.Windows.Forms.RadioButton
        Me.RadioButton10min = New System.Windows.Forms.RadioButton
        Me.RadioButton15min = New System.Windows.Forms.RadioButton
        Me.RadioButton30min = New System.Windows.Forms.RadioButton
        Me.RadioButton1hour = New System.Windows.Forms.RadioButton
        Me.Help = New System.Windows.Forms.Button
        Me.Cancel = New System.Windows.Forms.Button
        Me.OK = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.TextBox1)
        Me.GroupBox1.Controls.Add(Me.RadioButtonCustom)
        Me.GroupBox1.Controls.Add(Me.RadioButton1min)
        Me.GroupBox1.Controls.Add(Me.RadioButton2min)
        Me.GroupBox1.Controls.Add(Me.RadioButton5min)
        Me.GroupBox1.Controls.Add(Me.RadioButton10min)
        Me.GroupBox1.Controls.Add(Me.RadioButton15min)
        Me.GroupBox1.Controls.Add(Me.RadioButton30min)
        Me.GroupBox1.Controls.Add(Me.RadioButton1hour)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(87, 172)
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(33, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(24, 13)
        Me.Label1.Text = "sec"
        '
        'TextBox1
        '
        Me.TextBox1.Enabled = False
        Me.TextBox1.Location = New System.Drawing.Point(26, 138)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(43, 21)
        Me.TextBox1.TabIndex = 23
        Me.TextBox1.Text = "12"
        '
        'RadioButtonCustom
        '
        Me.RadioButtonCustom.Location = New System.Drawing.Point(6, 139)
        Me.RadioButtonCustom.Name = "RadioButtonCustom"
        Me.RadioButtonCustom.Size = New System.Drawing.Size(18, 20)
        Me.RadioButtonCustom.TabIndex = 22
        '
        'RadioButton1min
        '
        Me.RadioButton1min.Location = New System.Drawing.Point(6, 11)
        Me.RadioButton1min.Name = "RadioButton1min"
        Me.RadioButton1min.Size = New System.Drawing.Size(29, 20)
        Me.RadioButton1min.TabIndex = 15
        Me.RadioButton1min.Text = "1"
        '
        'RadioButton2min
        '
        Me.RadioButton2min.Location = New System.Drawing.Point(6, 30)
        Me.RadioButton2min.Name = "RadioButton2min"
        Me.RadioButton2min.Size = New System.Drawing.Size(42, 20)
        Me.RadioButton2min.TabIndex = 16
        Me.RadioButton2min.Text = "2"
        '
        'RadioButton5min
        '
        Me.RadioButton5min.Location = New System.Drawing.Point(6, 49)
        Me.RadioButton5min.Name = "RadioButton5min"
        Me.RadioButton5min.Size = New System.Drawing.Size(42, 20)
        Me.RadioButton5min.TabIndex = 17
        Me.RadioButton5min.Text = "5"
        '
        'RadioButton10min
        '
        Me.RadioButton10min.Location = New System.Drawing.Point(6, 67)
        Me.RadioButton10min.Name = "RadioButton10min"
        Me.RadioButton10min.Size = New System.Drawing.Size(42, 20)
        Me.RadioButton10min.TabIndex = 18
        Me.RadioButton10min.Text = "10"
        '
        'RadioButton15min
        '
        Me.RadioButton15min.Location = New System.Drawing.Point(6, 85)
        Me.RadioButton15min.Name = "RadioButton15min"
        Me.RadioButton15min.Size = New System.Drawing.Size(42, 20)
        Me.RadioButton15min.TabIndex = 19
        Me.RadioButton15min.Text = "15"
        '
        'RadioButton30min
        '
        Me.RadioButton30min.Location = New System.Drawing.Point(6, 104)
        Me.RadioButton30min.Name = "RadioButton30min"
        Me.RadioButton30min.Size = New System.Drawing.Size(42, 20)
        Me.RadioButton30min.TabIndex = 20
        Me.RadioButton30min.Text = "30"
        '
        'RadioButton1hour
        '
        Me.RadioButton1hour.Location = New System.Drawing.Point(6, 122)
        Me.RadioButton1hour.Name = "RadioButton1hour"
        Me.RadioButton1hour.Size = New System.Drawing.Size(57, 20)
        Me.RadioButton1hour.TabIndex = 21
        Me.RadioButton1hour.Text = "60"
        '
        'Help
        '
        Me.Help.Location = New System.Drawing.Point(105, 79)
        Me.Help.Name = "Help"
        Me.Help.Size = New System.Drawing.Size(75, 23)
        Me.Help.TabIndex = 8
        Me.Help.Text = "Help"
        '
        'Cancel
        '
        Me.Cancel.Location = New System.Drawing.Point(105, 50)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(75, 23)
        Me.Cancel.TabIndex = 7
        Me.Cancel.Text = "Cancel"
        '
        'OK
        '
        Me.OK.Location = New System.Drawing.Point(105, 21)
        Me.OK.Name = "OK"
        Me.OK.Size = New System.Drawing.Size(75, 23)
        Me.OK.TabIndex = 6
        Me.OK.Text = "OK"
        '
        'ScrollSetup
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(240, 294)
        Me.ControlBox = False
        Me.Controls.Add(Me.Help)
        Me.Controls.Add(Me.Cancel)
        Me.Controls.Add(Me.OK)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "ScrollSetup"
        Me.Text = "Scroll Setup"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.Panel
    Friend WithEvents RadioButton1min As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2min As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton5min As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton10min As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton15min As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton30min As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1hour As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents RadioButtonCustom As System.Windows.Forms.RadioButton
    Friend WithEvents Help As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents OK As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
