<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class Graph
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.GraphSensorType = New System.Windows.Forms.Label
        Me.GraphPicture1 = New System.Windows.Forms.PictureBox
        Me.GraphMaxLabel = New System.Windows.Forms.Label
        Me.GraphMinLabel = New System.Windows.Forms.Label
        Me.GraphCurLabel = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'GraphSensorType
        '
        Me.GraphSensorType.Location = New System.Drawing.Point(4, 4)
        Me.GraphSensorType.Name = "GraphSensorType"
        Me.GraphSensorType.Size = New System.Drawing.Size(110, 20)
        Me.GraphSensorType.Text = "GraphSensorType"
        '
        'GraphPicture1
        '
        Me.GraphPicture1.Location = New System.Drawing.Point(62, 27)
        Me.GraphPicture1.Name = "GraphPicture1"
        Me.GraphPicture1.Size = New System.Drawing.Size(135, 86)
        '
        'GraphMaxLabel
        '
        Me.GraphMaxLabel.Location = New System.Drawing.Point(4, 28)
        Me.GraphMaxLabel.Name = "GraphMaxLabel"
        Me.GraphMaxLabel.Size = New System.Drawing.Size(52, 20)
        Me.GraphMaxLabel.Text = "Label2"
        '
        'GraphMinLabel
        '
        Me.GraphMinLabel.Location = New System.Drawing.Point(4, 92)
        Me.GraphMinLabel.Name = "GraphMinLabel"
        Me.GraphMinLabel.Size = New System.Drawing.Size(52, 20)
        Me.GraphMinLabel.Text = "Label3"
        '
        'GraphCurLabel
        '
        Me.GraphCurLabel.Location = New System.Drawing.Point(145, 4)
        Me.GraphCurLabel.Name = "GraphCurLabel"
        Me.GraphCurLabel.Size = New System.Drawing.Size(52, 20)
        Me.GraphCurLabel.Text = "Label2"
        '
        'Graph
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.GraphCurLabel)
        Me.Controls.Add(Me.GraphMinLabel)
        Me.Controls.Add(Me.GraphMaxLabel)
        Me.Controls.Add(Me.GraphPicture1)
        Me.Controls.Add(Me.GraphSensorType)
        Me.Name = "Graph"
        Me.Size = New System.Drawing.Size(200, 126)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GraphSensorType As System.Windows.Forms.Label
    Friend WithEvents GraphPicture1 As System.Windows.Forms.PictureBox
    Friend WithEvents GraphMaxLabel As System.Windows.Forms.Label
    Friend WithEvents GraphMinLabel As System.Windows.Forms.Label
    Friend WithEvents GraphCurLabel As System.Windows.Forms.Label

End Class
