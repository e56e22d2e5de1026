<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetBP
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.BarometricPressureLabel = New System.Windows.Forms.Label()
        Me.ElevationLabel = New System.Windows.Forms.Label()
        Me.BPTextBox = New System.Windows.Forms.TextBox()
        Me.ELTextBox = New System.Windows.Forms.TextBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.CheckBP = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.MainMenu2 = New System.Windows.Forms.MainMenu()
        Me.SuspendLayout()
        '
        'BarometricPressureLabel
        '
        Me.BarometricPressureLabel.Location = New System.Drawing.Point(12, 27)
        Me.BarometricPressureLabel.Name = "BarometricPressureLabel"
        Me.BarometricPressureLabel.Size = New System.Drawing.Size(145, 35)
        Me.BarometricPressureLabel.Text = "1) entering a value for BP (mm/Hg):"
        '
        'ElevationLabel
        '
        Me.ElevationLabel.Location = New System.Drawing.Point(12, 62)
        Me.ElevationLabel.Name = "ElevationLabel"
        Me.ElevationLabel.Size = New System.Drawing.Size(145, 32)
        Me.ElevationLabel.Text = "2) or, entering a value for elevation (ft):"
        '
        'BPTextBox
        '
        Me.BPTextBox.Location = New System.Drawing.Point(169, 34)
        Me.BPTextBox.Name = "BPTextBox"
        Me.BPTextBox.Size = New System.Drawing.Size(59, 21)
        Me.BPTextBox.TabIndex = 4
        '
        'ELTextBox
        '
        Me.ELTextBox.Location = New System.Drawing.Point(169, 67)
        Me.ELTextBox.Name = "ELTextBox"
        Me.ELTextBox.Size = New System.Drawing.Size(59, 21)
        Me.ELTextBox.TabIndex = 5
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(86, 228)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(68, 23)
        Me.Button2.TabIndex = 7
        Me.Button2.Text = "&Cancel"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(12, 228)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(68, 23)
        Me.Button1.TabIndex = 6
        Me.Button1.Text = "&OK"
        '
        'CheckBP
        '
        Me.CheckBP.Location = New System.Drawing.Point(163, 111)
        Me.CheckBP.Name = "CheckBP"
        Me.CheckBP.Size = New System.Drawing.Size(65, 23)
        Me.CheckBP.TabIndex = 10
        Me.CheckBP.Text = "Get BP"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(12, 102)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(145, 50)
        Me.Label5.Text = "3) or, reading BP from the M2 if you have a depth sensor:"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 6)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(162, 21)
        Me.Label2.Text = "I'm going to set BP by:"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(160, 228)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(68, 23)
        Me.Button3.TabIndex = 7
        Me.Button3.Text = "&Help"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 152)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(142, 63)
        Me.Label1.Text = "4) or, to check the BP you're using (or if you don't have a Depth sensor) click ""C" & _
            "heck BP"":"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(163, 152)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(65, 23)
        Me.Button4.TabIndex = 16
        Me.Button4.Text = "Check BP"
        '
        'SetBP
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CheckBP)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.ELTextBox)
        Me.Controls.Add(Me.BPTextBox)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.ElevationLabel)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.BarometricPressureLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu2
        Me.MinimizeBox = False
        Me.Name = "SetBP"
        Me.Text = "Set Barometric Pressure"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BarometricPressureLabel As System.Windows.Forms.Label
    Friend WithEvents ElevationLabel As System.Windows.Forms.Label
    Friend WithEvents BPTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ELTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents CheckBP As System.Windows.Forms.Button
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents MainMenu2 As System.Windows.Forms.MainMenu
End Class
