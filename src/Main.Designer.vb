<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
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
    Private mainMenu1 As System.Windows.Forms.MainMenu

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.mainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.SetSnapshotLocation = New System.Windows.Forms.MenuItem
        Me.ViewSnapshotFile = New System.Windows.Forms.MenuItem
        Me.ScrollIntervalToolStripMenuItem = New System.Windows.Forms.MenuItem
        Me.GraphingToolStripMenuItem = New System.Windows.Forms.MenuItem
        Me.AboutButton = New System.Windows.Forms.MenuItem
        Me.MenuItem9 = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.ManageMantaFilesToolStripMenuItem = New System.Windows.Forms.MenuItem
        Me.LoggingIntervalToolStripMenuItem = New System.Windows.Forms.MenuItem
        Me.CalRecordToolStripMenuItem = New System.Windows.Forms.MenuItem
        Me.SensorInfoToolStripMenuItem = New System.Windows.Forms.MenuItem
        Me.CalibrateToolStripMenuItem = New System.Windows.Forms.MenuItem
        Me.SetMantaTimeToolStripMenuItem = New System.Windows.Forms.MenuItem
        Me.SetBPToolStripMenuItem = New System.Windows.Forms.MenuItem
        Me.Manta2VersionToolStripMenuItem = New System.Windows.Forms.MenuItem
        Me.TurnCirculatorOn = New System.Windows.Forms.MenuItem
        Me.Logging = New System.Windows.Forms.MenuItem
        Me.WipeOneCycle = New System.Windows.Forms.MenuItem
        Me.TakeaSnapshot = New System.Windows.Forms.Button
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.TakeaSnapshotWithAnnotate = New System.Windows.Forms.Button
        Me.ListView2 = New System.Windows.Forms.ListView
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.StatusBar
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.TurbidityWipesToolStripMenuItem = New System.Windows.Forms.MenuItem
        Me.AutoShutDownTimeToolStripMenuItem = New System.Windows.Forms.MenuItem
        Me.DOWarmupTimeToolStripMenuItem = New System.Windows.Forms.MenuItem
        Me.CircWarmupTimeToolStripMenuItem = New System.Windows.Forms.MenuItem
        Me.ExportAllFiles = New System.Windows.Forms.MenuItem
        Me.SetLogFileNameToolStripMenuItem = New System.Windows.Forms.MenuItem
        Me.SetExportFileLocationToolStripMenuItem = New System.Windows.Forms.MenuItem
        Me.SuspendLayout()
        '
        'mainMenu1
        '
        Me.mainMenu1.MenuItems.Add(Me.MenuItem1)
        Me.mainMenu1.MenuItems.Add(Me.MenuItem2)
        Me.mainMenu1.MenuItems.Add(Me.TurnCirculatorOn)
        Me.mainMenu1.MenuItems.Add(Me.Logging)
        Me.mainMenu1.MenuItems.Add(Me.WipeOneCycle)
        '
        'MenuItem1
        '
        Me.MenuItem1.MenuItems.Add(Me.SetSnapshotLocation)
        Me.MenuItem1.MenuItems.Add(Me.ViewSnapshotFile)
        Me.MenuItem1.MenuItems.Add(Me.ScrollIntervalToolStripMenuItem)
        Me.MenuItem1.MenuItems.Add(Me.GraphingToolStripMenuItem)
        Me.MenuItem1.MenuItems.Add(Me.AboutButton)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem9)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem3)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem4)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem5)
        Me.MenuItem1.MenuItems.Add(Me.SetExportFileLocationToolStripMenuItem)
        Me.MenuItem1.Text = "PDA"
        '
        'SetSnapshotLocation
        '
        Me.SetSnapshotLocation.Text = "Snapshot Locations..."
        '
        'ViewSnapshotFile
        '
        Me.ViewSnapshotFile.Text = "View Snapshot File..."
        '
        'ScrollIntervalToolStripMenuItem
        '
        Me.ScrollIntervalToolStripMenuItem.Text = "Set Scroll Interval..."
        '
        'GraphingToolStripMenuItem
        '
        Me.GraphingToolStripMenuItem.Text = "Graphing..."
        '
        'AboutButton
        '
        Me.AboutButton.Text = "About..."
        '
        'MenuItem9
        '
        Me.MenuItem9.Text = "Exit"
        '
        'MenuItem3
        '
        Me.MenuItem3.Text = "Enable GPS"
        '
        'MenuItem4
        '
        Me.MenuItem4.Enabled = False
        Me.MenuItem4.Text = "Show GPS Location..."
        '
        'MenuItem5
        '
        Me.MenuItem5.Text = "Automatic Snapshot..."
        '
        'MenuItem2
        '
        Me.MenuItem2.MenuItems.Add(Me.ManageMantaFilesToolStripMenuItem)
        Me.MenuItem2.MenuItems.Add(Me.LoggingIntervalToolStripMenuItem)
        Me.MenuItem2.MenuItems.Add(Me.CalRecordToolStripMenuItem)
        Me.MenuItem2.MenuItems.Add(Me.SensorInfoToolStripMenuItem)
        Me.MenuItem2.MenuItems.Add(Me.CalibrateToolStripMenuItem)
        Me.MenuItem2.MenuItems.Add(Me.Manta2VersionToolStripMenuItem)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem6)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem7)
        Me.MenuItem2.MenuItems.Add(Me.TurbidityWipesToolStripMenuItem)
        Me.MenuItem2.MenuItems.Add(Me.AutoShutDownTimeToolStripMenuItem)
        Me.MenuItem2.MenuItems.Add(Me.DOWarmupTimeToolStripMenuItem)
        Me.MenuItem2.MenuItems.Add(Me.CircWarmupTimeToolStripMenuItem)
        Me.MenuItem2.MenuItems.Add(Me.ExportAllFiles)
        Me.MenuItem2.MenuItems.Add(Me.SetLogFileNameToolStripMenuItem)
        Me.MenuItem2.Text = "Manta2"
        '
        'ManageMantaFilesToolStripMenuItem
        '
        Me.ManageMantaFilesToolStripMenuItem.Text = "Manage Manta 2 Files..."
        '
        'LoggingIntervalToolStripMenuItem
        '
        Me.LoggingIntervalToolStripMenuItem.Text = "Logging Set-Up..."
        '
        'CalRecordToolStripMenuItem
        '
        Me.CalRecordToolStripMenuItem.Text = "Cal Record..."
        '
        'SensorInfoToolStripMenuItem
        '
        Me.SensorInfoToolStripMenuItem.Text = "Sensors and Params List..."
        '
        'CalibrateToolStripMenuItem
        '
        Me.CalibrateToolStripMenuItem.MenuItems.Add(Me.SetMantaTimeToolStripMenuItem)
        Me.CalibrateToolStripMenuItem.MenuItems.Add(Me.SetBPToolStripMenuItem)
        Me.CalibrateToolStripMenuItem.Text = "Calibrate"
        '
        'SetMantaTimeToolStripMenuItem
        '
        Me.SetMantaTimeToolStripMenuItem.Text = "Set Date/Time..."
        '
        'SetBPToolStripMenuItem
        '
        Me.SetBPToolStripMenuItem.Text = "Set BP..."
        '
        'Manta2VersionToolStripMenuItem
        '
        Me.Manta2VersionToolStripMenuItem.Text = "Manta 2 Version..."
        '
        'TurnCirculatorOn
        '
        Me.TurnCirculatorOn.Text = "Circ Off"
        '
        'Logging
        '
        Me.Logging.Text = "Log Off"
        '
        'WipeOneCycle
        '
        Me.WipeOneCycle.Text = "Wipe"
        '
        'TakeaSnapshot
        '
        Me.TakeaSnapshot.Location = New System.Drawing.Point(4, 3)
        Me.TakeaSnapshot.Name = "TakeaSnapshot"
        Me.TakeaSnapshot.Size = New System.Drawing.Size(115, 23)
        Me.TakeaSnapshot.TabIndex = 3
        Me.TakeaSnapshot.Text = "Snapshot"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'ListView1
        '
        Me.ListView1.Columns.Add(Me.ColumnHeader1)
        Me.ListView1.Columns.Add(Me.ColumnHeader2)
        Me.ListView1.Columns.Add(Me.ColumnHeader3)
        Me.ListView1.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Regular)
        Me.ListView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.ListView1.Location = New System.Drawing.Point(4, 29)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(233, 216)
        Me.ListView1.TabIndex = 8
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "ColumnHeader"
        Me.ColumnHeader1.Width = 115
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "ColumnHeader"
        Me.ColumnHeader2.Width = 55
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "ColumnHeader"
        Me.ColumnHeader3.Width = 63
        '
        'TakeaSnapshotWithAnnotate
        '
        Me.TakeaSnapshotWithAnnotate.Location = New System.Drawing.Point(122, 3)
        Me.TakeaSnapshotWithAnnotate.Name = "TakeaSnapshotWithAnnotate"
        Me.TakeaSnapshotWithAnnotate.Size = New System.Drawing.Size(115, 23)
        Me.TakeaSnapshotWithAnnotate.TabIndex = 10
        Me.TakeaSnapshotWithAnnotate.Text = "SS && Annotate"
        '
        'ListView2
        '
        Me.ListView2.Location = New System.Drawing.Point(105, 225)
        Me.ListView2.Name = "ListView2"
        Me.ListView2.Size = New System.Drawing.Size(29, 20)
        Me.ListView2.TabIndex = 12
        Me.ListView2.Visible = False
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.Location = New System.Drawing.Point(2, 225)
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        Me.ToolStripProgressBar1.Size = New System.Drawing.Size(235, 20)
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Location = New System.Drawing.Point(0, 246)
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(240, 22)
        Me.ToolStripStatusLabel1.Text = "Manta Not Connected"
        '
        'MenuItem6
        '
        Me.MenuItem6.Text = "Add Custom Param..."
        '
        'MenuItem7
        '
        Me.MenuItem7.Text = "Del Custom Param..."
        '
        'TurbidityWipesToolStripMenuItem
        '
        Me.TurbidityWipesToolStripMenuItem.Text = "Turbidity Wipes..."
        '
        'AutoShutDownTimeToolStripMenuItem
        '
        Me.AutoShutDownTimeToolStripMenuItem.Text = "Auto Shutdown Time..."
        '
        'DOWarmupTimeToolStripMenuItem
        '
        Me.DOWarmupTimeToolStripMenuItem.Text = "DO Warmup Time..."
        '
        'CircWarmupTimeToolStripMenuItem
        '
        Me.CircWarmupTimeToolStripMenuItem.Text = "Circ Warmup Time..."
        '
        'ExportAllFiles
        '
        Me.ExportAllFiles.Text = "Export All Files..."
        '
        'SetLogFileNameToolStripMenuItem
        '
        Me.SetLogFileNameToolStripMenuItem.Text = "Set Log File..."
        '
        'SetExportFileLocationToolStripMenuItem
        '
        Me.SetExportFileLocationToolStripMenuItem.Text = "Export Folder..."
        '
        'Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.ToolStripProgressBar1)
        Me.Controls.Add(Me.ToolStripStatusLabel1)
        Me.Controls.Add(Me.ListView2)
        Me.Controls.Add(Me.TakeaSnapshotWithAnnotate)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.TakeaSnapshot)
        Me.Menu = Me.mainMenu1
        Me.Name = "Main"
        Me.Text = "CalriRen"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents LoggingIntervalToolStripMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ManageMantaFilesToolStripMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents TakeaSnapshot As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents SetSnapshotLocation As System.Windows.Forms.MenuItem
    Friend WithEvents TakeaSnapshotWithAnnotate As System.Windows.Forms.Button
    Friend WithEvents ListView2 As System.Windows.Forms.ListView
    Friend WithEvents ScrollIntervalToolStripMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents GraphingToolStripMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ToolStripProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents TurnCirculatorOn As System.Windows.Forms.MenuItem
    Friend WithEvents ViewSnapshotFile As System.Windows.Forms.MenuItem
    Friend WithEvents CalRecordToolStripMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents SensorInfoToolStripMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents CalibrateToolStripMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents AboutButton As System.Windows.Forms.MenuItem
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.StatusBar
    Friend WithEvents Logging As System.Windows.Forms.MenuItem
    Friend WithEvents SetMantaTimeToolStripMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents SetBPToolStripMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents WipeOneCycle As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents Manta2VersionToolStripMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents TurbidityWipesToolStripMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents AutoShutDownTimeToolStripMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents DOWarmupTimeToolStripMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents CircWarmupTimeToolStripMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ExportAllFiles As System.Windows.Forms.MenuItem
    Friend WithEvents SetLogFileNameToolStripMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents SetExportFileLocationToolStripMenuItem As System.Windows.Forms.MenuItem

End Class
