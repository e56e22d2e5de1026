<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DateTimeSet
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.Hour = New System.Windows.Forms.TextBox
        Me.Minute = New System.Windows.Forms.TextBox
        Me.Second = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Year = New System.Windows.Forms.TextBox
        Me.Month = New System.Windows.Forms.TextBox
        Me.Day = New System.Windows.Forms.TextBox
        Me.SyncButton = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(216, 16)
        Me.Label1.Text = "Time (24 h): hour, minute, second"
        '
        'Hour
        '
        Me.Hour.Location = New System.Drawing.Point(12, 27)
        Me.Hour.Name = "Hour"
        Me.Hour.Size = New System.Drawing.Size(40, 21)
        Me.Hour.TabIndex = 1
        '
        'Minute
        '
        Me.Minute.Location = New System.Drawing.Point(58, 27)
        Me.Minute.Name = "Minute"
        Me.Minute.Size = New System.Drawing.Size(40, 21)
        Me.Minute.TabIndex = 2
        '
        'Second
        '
        Me.Second.Location = New System.Drawing.Point(104, 27)
        Me.Second.Name = "Second"
        Me.Second.Size = New System.Drawing.Size(40, 21)
        Me.Second.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 58)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(216, 16)
        Me.Label2.Text = "Date: year (2 digits), month, day"
        '
        'Year
        '
        Me.Year.Location = New System.Drawing.Point(12, 76)
        Me.Year.Name = "Year"
        Me.Year.Size = New System.Drawing.Size(40, 21)
        Me.Year.TabIndex = 4
        '
        'Month
        '
        Me.Month.Location = New System.Drawing.Point(58, 76)
        Me.Month.Name = "Month"
        Me.Month.Size = New System.Drawing.Size(40, 21)
        Me.Month.TabIndex = 5
        '
        'Day
        '
        Me.Day.Location = New System.Drawing.Point(104, 76)
        Me.Day.Name = "Day"
        Me.Day.Size = New System.Drawing.Size(40, 21)
        Me.Day.TabIndex = 6
        '
        'SyncButton
        '
        Me.SyncButton.Location = New System.Drawing.Point(12, 110)
        Me.SyncButton.Name = "SyncButton"
        Me.SyncButton.Size = New System.Drawing.Size(132, 23)
        Me.SyncButton.TabIndex = 7
        Me.SyncButton.Text = "&Sync to PC"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(43, 146)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 8
        Me.Button1.Text = "&OK"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(125, 146)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 9
        Me.Button2.Text = "&Cancel"
        '
        'DateTimeSet
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.SyncButton)
        Me.Controls.Add(Me.Day)
        Me.Controls.Add(Me.Month)
        Me.Controls.Add(Me.Year)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Second)
        Me.Controls.Add(Me.Minute)
        Me.Controls.Add(Me.Hour)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DateTimeSet"
        Me.Text = "Set Manta 2 Time/Date"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Hour As System.Windows.Forms.TextBox
    Friend WithEvents Minute As System.Windows.Forms.TextBox
    Friend WithEvents Second As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Year As System.Windows.Forms.TextBox
    Friend WithEvents Month As System.Windows.Forms.TextBox
    Friend WithEvents Day As System.Windows.Forms.TextBox
    Friend WithEvents SyncButton As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
End Class
