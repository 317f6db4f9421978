' Stand-in for the commercial LogicNP FolderView shell control, built on Windows Forms' TreeView.
' It holds only the members that the program uses: this machine's folders as a tree that loads as
' nodes open, NodeClick, SelectNode and the FileView it fills.
Imports System.IO
Imports System.Windows.Forms

Namespace LogicNP.FolderViewControl

    Public Enum BorderStyles
        WindowsTextBoxEdge
    End Enum

    Public Class FolderViewNode
        Inherits TreeNode

        Public ReadOnly Property Path As String

        Friend Sub New(FolderPath As String, Name As String)
            MyBase.New(Name)
            Me.Path = FolderPath
            ' A placeholder child shows the expander until the node is opened and loaded.
            Nodes.Add(New TreeNode())
        End Sub

        Friend Sub Load()
            If Nodes.Count <> 1 OrElse TypeOf Nodes(0) Is FolderViewNode Then Return
            Nodes.Clear()
            Try
                Dim folders() As String = Directory.GetDirectories(Path)
                Array.Sort(folders, StringComparer.OrdinalIgnoreCase)
                For Each folder As String In folders
                    If (File.GetAttributes(folder) And FileAttributes.Hidden) = 0 Then
                        Nodes.Add(New FolderViewNode(folder, IO.Path.GetFileName(folder)))
                    End If
                Next
            Catch ex As UnauthorizedAccessException
                ' A folder that can't be read shows no children.
            Catch ex As IOException
            End Try
        End Sub
    End Class

    Public Class FolderViewEventArgs
        Inherits EventArgs

        Public ReadOnly Property Node As FolderViewNode

        Friend Sub New(Node As FolderViewNode)
            Me.Node = Node
        End Sub
    End Class

    Public Class FolderView
        Inherits Control

        Private WithEvents _tree As New TreeView With {.Dock = DockStyle.Fill, .HideSelection = False}

        Public Event NodeClick As EventHandler(Of FolderViewEventArgs)

        Public Property BorderStyle As BorderStyles

        ''' <summary>The file list that shows the files of the folder selected here.</summary>
        Public Property FileView As LogicNP.FileViewControl.FileView

        Public Sub New()
            Controls.Add(_tree)
            For Each drive As String In Directory.GetLogicalDrives()
                Dim root As String = Path.GetPathRoot(drive)
                If _tree.Nodes.ContainsKey(root) Then Continue For
                Dim node As New FolderViewNode(root, root) With {.Name = root}
                _tree.Nodes.Add(node)
            Next
        End Sub

        ''' <summary>
        ''' Opens the tree down to FolderPath, selects that folder and fills the FileView. A path
        ''' that does not exist selects nothing.
        ''' </summary>
        Public Sub SelectNode(FolderPath As String, Expand As Boolean, EnsureVisible As Boolean)
            If Not Directory.Exists(FolderPath) Then Return
            Dim target As String = Path.GetFullPath(FolderPath).TrimEnd(Path.DirectorySeparatorChar)
            Dim node As FolderViewNode = Nothing
            Dim level As TreeNodeCollection = _tree.Nodes
            Do
                Dim found As FolderViewNode = Nothing
                For Each candidate As FolderViewNode In level
                    Dim candidatePath As String = candidate.Path.TrimEnd(Path.DirectorySeparatorChar)
                    If String.Equals(candidatePath, target, StringComparison.OrdinalIgnoreCase) OrElse
                       target.StartsWith(candidatePath & Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase) Then
                        found = candidate
                        Exit For
                    End If
                Next
                If found Is Nothing Then Return
                node = found
                If String.Equals(node.Path.TrimEnd(Path.DirectorySeparatorChar), target, StringComparison.OrdinalIgnoreCase) Then Exit Do
                node.Load()
                node.Expand()
                level = node.Nodes
            Loop
            _tree.SelectedNode = node
            If Expand Then node.Expand()
            If EnsureVisible Then node.EnsureVisible()
            ShowFiles(node)
        End Sub

        Private Sub ShowFiles(Node As FolderViewNode)
            If FileView IsNot Nothing Then FileView.ShowFolder(Node.Path)
        End Sub

        Private Sub _tree_BeforeExpand(sender As Object, e As TreeViewCancelEventArgs) Handles _tree.BeforeExpand
            CType(e.Node, FolderViewNode).Load()
        End Sub

        Private Sub _tree_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles _tree.NodeMouseClick
            ' A click on the expander only opens the folder.
            If Not e.Node.Bounds.Contains(e.Location) Then Return
            Dim node As FolderViewNode = CType(e.Node, FolderViewNode)
            _tree.SelectedNode = node
            ShowFiles(node)
            RaiseEvent NodeClick(Me, New FolderViewEventArgs(node))
        End Sub
    End Class
End Namespace
