<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SensorInfo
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
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader7 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader8 = New System.Windows.Forms.ColumnHeader
        Me.CanButton = New System.Windows.Forms.Button
        Me.OKbutton = New System.Windows.Forms.Button
        Me.Up = New System.Windows.Forms.Button
        Me.Down = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'ListView1
        '
        Me.ListView1.CheckBoxes = True
        Me.ListView1.Columns.Add(Me.ColumnHeader1)
        Me.ListView1.Columns.Add(Me.ColumnHeader2)
        Me.ListView1.Columns.Add(Me.ColumnHeader4)
        Me.ListView1.Columns.Add(Me.ColumnHeader5)
        Me.ListView1.Columns.Add(Me.ColumnHeader7)
        Me.ListView1.Columns.Add(Me.ColumnHeader6)
        Me.ListView1.Columns.Add(Me.ColumnHeader8)
        Me.ListView1.FullRowSelect = True
        Me.ListView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView1.Location = New System.Drawing.Point(0, 47)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(240, 160)
        Me.ListView1.TabIndex = 0
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Parameter"
        Me.ColumnHeader1.Width = 47
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Sensor"
        Me.ColumnHeader2.Width = 57
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "SRF"
        Me.ColumnHeader4.Width = 35
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "FW Ver."
        Me.ColumnHeader5.Width = 47
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "Port No."
        Me.ColumnHeader7.Width = 58
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Serial #"
        Me.ColumnHeader6.Width = 53
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = " "
        Me.ColumnHeader8.Width = 53
        '
        'CanButton
        '
        Me.CanButton.Location = New System.Drawing.Point(122, 237)
        Me.CanButton.Name = "CanButton"
        Me.CanButton.Size = New System.Drawing.Size(72, 23)
        Me.CanButton.TabIndex = 1
        Me.CanButton.Text = "&Cancel"
        '
        'OKbutton
        '
        Me.OKbutton.Location = New System.Drawing.Point(122, 213)
        Me.OKbutton.Name = "OKbutton"
        Me.OKbutton.Size = New System.Drawing.Size(72, 23)
        Me.OKbutton.TabIndex = 2
        Me.OKbutton.Text = "&OK"
        '
        'Up
        '
        Me.Up.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Up.Location = New System.Drawing.Point(1, 213)
        Me.Up.Name = "Up"
        Me.Up.Size = New System.Drawing.Size(24, 23)
        Me.Up.TabIndex = 3
        Me.Up.Text = "^"
        '
        'Down
        '
        Me.Down.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Down.Location = New System.Drawing.Point(1, 237)
        Me.Down.Name = "Down"
        Me.Down.Size = New System.Drawing.Size(24, 23)
        Me.Down.TabIndex = 4
        Me.Down.Text = "v"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(31, 218)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(85, 42)
        Me.Label1.Text = "Change Display Order"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(3, 6)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(230, 38)
        Me.Label2.Text = "Click to select a parameter (logged, calibrated, and displayed)"
        '
        'SensorInfo
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Down)
        Me.Controls.Add(Me.Up)
        Me.Controls.Add(Me.OKbutton)
        Me.Controls.Add(Me.CanButton)
        Me.Controls.Add(Me.ListView1)
        Me.MinimizeBox = False
        Me.Name = "SensorInfo"
        Me.Text = "Sensor and Parameter List"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents CanButton As System.Windows.Forms.Button
    Friend WithEvents OKbutton As System.Windows.Forms.Button
    Friend WithEvents Up As System.Windows.Forms.Button
    Friend WithEvents Down As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
End Class
