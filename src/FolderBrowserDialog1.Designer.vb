Partial Class FolderBrowserDialog1
    Inherits Form

    Private folderIcons As ImageList
   Private WithEvents treeViewFileStructure As TreeView
   Friend WithEvents Button1 As System.Windows.Forms.Button
   Friend WithEvents Button2 As System.Windows.Forms.Button
   Friend WithEvents Button3 As System.Windows.Forms.Button

   Private Sub InitializeComponent()
      treeViewFileStructure = New TreeView
      folderIcons = New ImageList
      Button1 = New System.Windows.Forms.Button
      Button2 = New System.Windows.Forms.Button
      Button3 = New System.Windows.Forms.Button
      Me.SuspendLayout()
      '
      'treeViewFileStructure
      '
      treeViewFileStructure.ImageIndex = 0
      treeViewFileStructure.ImageList = Me.folderIcons
      treeViewFileStructure.Location = New System.Drawing.Point(8, 32)
      treeViewFileStructure.Name = "treeViewFileStructure"
      treeViewFileStructure.SelectedImageIndex = 0
      treeViewFileStructure.ShowRootLines = False
      treeViewFileStructure.Size = New System.Drawing.Size(138, 259)
      treeViewFileStructure.TabIndex = 0
      '
      'folderIcons
      '
      Me.folderIcons.ImageSize = New System.Drawing.Size(16, 16)
      '
      'Button1
      '
      Me.Button1.Location = New System.Drawing.Point(152, 41)
      Me.Button1.Name = "Button1"
      Me.Button1.Size = New System.Drawing.Size(85, 23)
      Me.Button1.TabIndex = 1
      Me.Button1.Text = "New Folder"
      Me.Button1.Visible = False
      '
      'Button2
      '
      Me.Button2.Location = New System.Drawing.Point(152, 67)
      Me.Button2.Name = "Button2"
      Me.Button2.Size = New System.Drawing.Size(85, 23)
      Me.Button2.TabIndex = 2
      Me.Button2.Text = "OK"
      '
      'Button3
      '
      Me.Button3.Location = New System.Drawing.Point(152, 93)
      Me.Button3.Name = "Button3"
      Me.Button3.Size = New System.Drawing.Size(85, 23)
      Me.Button3.TabIndex = 3
      Me.Button3.Text = "Cancel"
      '
      'FolderBrowserDialog1
      '
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
      Me.ClientSize = New System.Drawing.Size(240, 294)
      Me.ControlBox = False
      Me.Controls.Add(Me.Button3)
      Me.Controls.Add(Me.Button2)
      Me.Controls.Add(Me.Button1)
      Me.Controls.Add(Me.treeViewFileStructure)
      Me.MaximizeBox = False
      Me.MinimizeBox = False
      Me.Name = "FolderBrowserDialog1"
      Me.Text = "Browse for Folder"
      Me.ResumeLayout(False)

   End Sub

End Class
