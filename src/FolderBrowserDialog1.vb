Friend Class FolderBrowserDialog1

    Dim Painted As Boolean
   Public m_path As String

   Public Sub New()
      MyBase.New()
      InitializeComponent()
      ' The image order is fixed: 0 is the folder, 1 is the device shown on the root, and 2 is the
      ' card used for Temporary directories.
      Me.folderIcons.Images.Add(New Bitmap(My.Resources.Folder))
      Me.folderIcons.Images.Add(New Bitmap(My.Resources.Device))
      Me.folderIcons.Images.Add(New Bitmap(My.Resources.Card))
      treeViewFileStructure.ImageIndex = 0
      treeViewFileStructure.SelectedImageIndex = 0
      ' With the root node's text empty, this separator makes every FullPath a device path, such
      ' as "\Storage Card\Data".
      treeViewFileStructure.PathSeparator = "\"
      ' Must come after the separator is set, since filling the tree reads FullPath.
      Reset() '  Fill the TreeView
   End Sub

   '  ACCESSOR TO FILEPATH PROPERTY   
   Public Property selectedPath() As String
      Get
         Return m_path
      End Get
      Set(ByVal Value As String)
         ' Ignore invalid paths.
         If System.IO.Directory.Exists(Value) Then
            m_path = Value
            ' Process each part of the path (tokens).
            Dim tokens As String() = Value.Split(New [Char](0) {"\"c})
            ' Now to begin working through the treeview
            Dim currentNode As TreeNode = treeViewFileStructure.Nodes(0)
            Dim nextNode As TreeNode
            For Each token As String In tokens
               ' Skip the \ token.
               If token <> "" Then
                  ' Expand the current node.
                  AddFolders(currentNode)
                  ' Locate the next node by its text value.
                  For Each nextNode In currentNode.Nodes
                     ' The match is case-sensitive. If no child matches, currentNode stays put and
                     ' the remaining tokens are searched under it.
                     If nextNode.Text = token Then
                        ' Retain a reference to that node
                        currentNode = nextNode
                        Exit For
                     End If
                  Next
               End If
            Next
            ' At this point, currentNode refers to the selected directory.
            ' Select the directory in the treeview and leave the rest as is
            treeViewFileStructure.SelectedNode = currentNode
         End If
      End Set
   End Property

   '  Add the root item to the treeview
   Private Sub AddRoot()
      treeViewFileStructure.BeginUpdate()
      Dim nodeRoot As TreeNode
      nodeRoot = treeViewFileStructure.Nodes.Add("")
      nodeRoot.ImageIndex = 1
      nodeRoot.SelectedImageIndex = 1
      treeViewFileStructure.EndUpdate()
   End Sub

   '  Add child treeview nodes from the selected node directory
   Private Sub AddFolders(ByVal tn As TreeNode)
      treeViewFileStructure.BeginUpdate()
      Dim currentTreeNode As TreeNode
      Dim currentSubFolder As String
      Dim currentDirectory As System.IO.DirectoryInfo
      Dim path As String

      If tn.FullPath = "" Then
         path = System.IO.Path.DirectorySeparatorChar
      Else
         path = tn.FullPath
      End If

      ' Clearing first lets a node be refilled without duplicating its children.
      tn.Nodes.Clear()
      '   Loop through and add the child folder nodes
      For Each currentSubFolder In System.IO.Directory.GetDirectories(path)
         currentTreeNode = New TreeNode()
         ' Keeps the text after the last backslash or slash, so "\Storage Card\Data" gives "Data".
         currentTreeNode.Text = currentSubFolder.Substring((currentSubFolder.LastIndexOfAny("\/".ToCharArray()) + 1), currentSubFolder.Length - currentSubFolder.LastIndexOfAny("\/".ToCharArray()) - 1)
         currentDirectory = New System.IO.DirectoryInfo(currentSubFolder)

         'Set icon index based on directory type
         If (currentDirectory.Attributes And IO.FileAttributes.Temporary) = IO.FileAttributes.Temporary Then
            currentTreeNode.ImageIndex = 2
            currentTreeNode.SelectedImageIndex = 2
         End If
         tn.Nodes.Add(currentTreeNode)

      Next
      treeViewFileStructure.EndUpdate()
   End Sub

   '  Completely resets the treeview
   Public Sub Reset()
      m_path = ""
      treeViewFileStructure.Nodes.Clear()
      AddRoot()
      AddFolders(treeViewFileStructure.Nodes(0))
      treeViewFileStructure.Nodes(0).Expand()
   End Sub

   '  Event handlers
   Private Sub treeViewFileStructure_Select(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles treeViewFileStructure.AfterSelect
      ' The root's empty path is reported as "\".
      If treeViewFileStructure.SelectedNode.FullPath = "" Then
         m_path = "\"
      Else
         m_path = treeViewFileStructure.SelectedNode.FullPath
      End If
      ' Children are read on first selection. A folder with no subfolders is read again each time
      ' it is selected.
      If treeViewFileStructure.SelectedNode.Nodes.Count = 0 Then
         AddFolders(treeViewFileStructure.SelectedNode)
      End If
   End Sub

   Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
      ' Setting DialogResult closes the modal dialog.
      Me.DialogResult = Windows.Forms.DialogResult.OK
   End Sub

   Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
      Me.DialogResult = Windows.Forms.DialogResult.Cancel
   End Sub

   Private Sub FolderBrowserDialog1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
      Dim nextControl As Control
      Dim nextSubControl As Control

      ' Scales the 240x320 layout once, and only when the screen is 800 pixels high. The hidden
      ' New Folder button is scaled too.
      If Not Painted And Main.myHeight = 800 Then
         For Each nextControl In Me.Controls
            nextControl.Left = nextControl.Left * Main.myWidth / 240
            nextControl.Top = nextControl.Top * Main.myHeight / 320
            nextControl.Height = nextControl.Height * Main.myHeight / 320
            nextControl.Width = nextControl.Width * Main.myWidth / 240
            For Each nextSubControl In nextControl.Controls
               nextSubControl.Left = nextSubControl.Left * Main.myWidth / 240
               nextSubControl.Top = nextSubControl.Top * Main.myHeight / 320
               nextSubControl.Height = nextSubControl.Height * Main.myHeight / 320
               nextSubControl.Width = nextSubControl.Width * Main.myWidth / 240
            Next
            If nextControl.Name = "ListView1" Then
               Dim listView1 As ListView = CType(nextControl, ListView)
               Dim header As ColumnHeader
               For Each header In listView1.Columns
                  header.Width = header.Width * Main.myWidth / 240
               Next
            End If

         Next
         Painted = True
         Me.Refresh()
      End If
   End Sub

End Class
