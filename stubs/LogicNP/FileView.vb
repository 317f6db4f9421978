' Stand-in for the commercial LogicNP FileView shell control, built on Windows Forms' ListView.
' It holds only the members that the program uses: the files of the folder that the FolderView
' selects that match FilePattern, several of which can be selected at once.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows.Forms

Namespace LogicNP.FileViewControl

    Public Enum BorderStyles
        WindowsTextBoxEdge
    End Enum

    Public Enum ViewStyles
        Details
    End Enum

    Public Enum SelectTypes
        All
    End Enum

    Public Class ListItem
        Private ReadOnly _item As ListViewItem

        Public ReadOnly Property Path As String

        Friend Sub New(FilePath As String)
            Path = FilePath
            _item = New ListViewItem(IO.Path.GetFileName(FilePath))
        End Sub

        Friend ReadOnly Property Item As ListViewItem
            Get
                Return _item
            End Get
        End Property

        Public Property Selected As Boolean
            Get
                Return _item.Selected
            End Get
            Set(value As Boolean)
                _item.Selected = value
            End Set
        End Property
    End Class

    Public Class FileView
        Inherits Control

        Private ReadOnly _list As New ListView With {.Dock = DockStyle.Fill, .View = View.List, .MultiSelect = True, .HideSelection = False}
        Private ReadOnly _items As New List(Of ListItem)

        ' Set by the designer; this stand-in only lists files, so they change nothing.
        Public Property AllowDiveIntoFolders As Boolean
        Public Property AllowDragDrop As Boolean
        Public Property AllowDragDropItemOrdering As Boolean
        Public Property AllowFileExecution As Boolean
        Public Property AllowItemRenaming As Boolean
        Public Property BorderStyle As BorderStyles
        Public Property HideColumnHeaders As Boolean
        Public Property ShowContextMenus As Boolean
        Public Property ShowFolders As Boolean
        Public Property ShowInfoTips As Boolean
        Public Property ShowSortColumnShaded As Boolean
        Public Property ShowSpecialFolders As Boolean
        Public Property ViewStyle As ViewStyles

        Public Property FilePattern As String = "*.*"
        Public Property ShowHiddenItems As Boolean

        Public Sub New(Container As IContainer)
            Container.Add(Me)
            Controls.Add(_list)
        End Sub

        Public ReadOnly Property Items As List(Of ListItem)
            Get
                Return _items
            End Get
        End Property

        Public ReadOnly Property ItemCount As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Public ReadOnly Property SelectedItems As List(Of ListItem)
            Get
                Return _items.FindAll(Function(i) i.Selected)
            End Get
        End Property

        Public ReadOnly Property SelectedCount As Integer
            Get
                Return SelectedItems.Count
            End Get
        End Property

        Public Sub SelectItems(Which As SelectTypes)
            For Each item As ListItem In _items
                item.Selected = True
            Next
        End Sub

        ''' <summary>The listed file of that name, or Nothing.</summary>
        Public Function GetItemFromName(Name As String) As ListItem
            Return _items.Find(Function(i) String.Equals(IO.Path.GetFileName(i.Path), Name, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>Lists the files of Folder that match FilePattern.</summary>
        Friend Sub ShowFolder(Folder As String)
            _list.Items.Clear()
            _items.Clear()
            Dim files() As String = Directory.GetFiles(Folder, FilePattern)
            Array.Sort(files, StringComparer.OrdinalIgnoreCase)
            For Each file As String In files
                If ShowHiddenItems OrElse (IO.File.GetAttributes(file) And FileAttributes.Hidden) = 0 Then
                    Dim item As New ListItem(file)
                    _items.Add(item)
                    _list.Items.Add(item.Item)
                End If
            Next
        End Sub
    End Class
End Namespace
