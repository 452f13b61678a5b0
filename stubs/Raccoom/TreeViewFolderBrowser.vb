' Stand-in for the folder tree of the outside library Raccoom.Windows.Forms, which is not to be had
' here: a TreeView with check boxes that reads the file system through System.IO, with only the
' members that MassiveRename calls.

Public Enum CheckboxBehaviorMode
    Standard
    CascadeAll
End Enum

<Flags()> Public Enum DriveTypes
    None = 0
End Enum

Public Class TreeViewFolderBrowser
    Inherits TreeView

    Private _cascading As Boolean

    Public Property DataSource As TreeViewFolderBrowserDataProviderShell32
    Public Property RootFolder As Environment.SpecialFolder
    Public Property DisabledFolders As New StringCollection
    Public Property CheckboxBehaviorMode As CheckboxBehaviorMode
    ''' <summary>Levels a cascading check reaches, the clicked node being the first; 0 has no limit.</summary>
    Public Property MaxCheckDepth As Integer
    Public Property StartCheckDepth As Integer
    Public Property DriveTypes As DriveTypes
    Public Property SelectedDirectories As StringCollection
    Public Property SelectedFolderPath As String
    Public Property ContextMenuStripStandard As ContextMenuStrip
    ''' <summary>Kept only: the menu's items raise their handlers themselves.</summary>
    Public Property ContextMenuStripHandlers As EventHandler()
    ''' <summary>The node that the context menu was opened on.</summary>
    Public Property NodeContextMenu As TreeNodePath

    Public Sub New()
        CheckBoxes = True
    End Sub

    ''' <summary>Fills the root nodes: for MyComputer one a logical drive.</summary>
    Public Sub Populate()
        Nodes.Clear()
        If RootFolder = Environment.SpecialFolder.MyComputer Then
            For Each drive As String In Environment.GetLogicalDrives()
                Nodes.Add(New TreeNodePath(drive, False))
            Next
        Else
            Nodes.Add(New TreeNodePath(Environment.GetFolderPath(RootFolder), False))
        End If
    End Sub

    ''' <summary>Reads the loaded node of a path anew; Nothing when the path is not in the tree.</summary>
    Public Function Populate(ByVal path As String) As TreeNodePath
        Dim node As TreeNodePath = FindNode(Nodes, path)
        If node IsNot Nothing Then LoadChildren(node)
        Return node
    End Function

    Public Function GetRootNode(ByVal path As String) As TreeNodePath
        Dim found As TreeNodePath = Nothing
        For Each node As TreeNodePath In Nodes
            If path.StartsWith(node.Path) AndAlso (found Is Nothing OrElse node.Path.Length > found.Path.Length) Then found = node
        Next
        Return found
    End Function

    Public ReadOnly Property NumChecked() As Integer
        Get
            Return CountChecked(Nodes)
        End Get
    End Property

    Private Shared Function CountChecked(ByVal nodes As TreeNodeCollection) As Integer
        Dim count As Integer = 0
        For Each node As TreeNode In nodes
            If TypeOf node Is TreeNodePath AndAlso node.Checked Then count += 1
            count += CountChecked(node.Nodes)
        Next
        Return count
    End Function

    Private Shared Function FindNode(ByVal nodes As TreeNodeCollection, ByVal path As String) As TreeNodePath
        For Each node As TreeNode In nodes
            Dim n As TreeNodePath = TryCast(node, TreeNodePath)
            If n Is Nothing Then Continue For
            If n.Path = path Then Return n
            Dim found As TreeNodePath = FindNode(n.Nodes, path)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>Subfolders first, then the files of the provider's mask if it shows files.</summary>
    Private Sub LoadChildren(ByVal node As TreeNodePath)
        node.Nodes.Clear()
        node.Loaded = True
        Try
            Dim dirs As String() = Directory.GetDirectories(node.Path)
            Array.Sort(dirs, StringComparer.Ordinal)
            For Each d As String In dirs
                node.Nodes.Add(New TreeNodePath(d, False))
            Next
            If DataSource Is Nothing OrElse Not DataSource.ShowFiles Then Exit Sub
            Dim files As String() = Directory.GetFiles(node.Path)
            Array.Sort(files, StringComparer.Ordinal)
            For Each f As String In files
                If TreeViewFolderBrowserDataProviderShell32.IsFileOfFileMask(f, DataSource.FileMask, DataSource.MaskInclude) Then
                    node.Nodes.Add(New TreeNodePath(f, True))
                End If
            Next
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
            ' An unreadable folder shows as empty.
        End Try
    End Sub

    Protected Overrides Sub OnBeforeExpand(ByVal e As TreeViewCancelEventArgs)
        Dim node As TreeNodePath = TryCast(e.Node, TreeNodePath)
        If node IsNot Nothing AndAlso Not node.Loaded Then LoadChildren(node)
        MyBase.OnBeforeExpand(e)
    End Sub

    Protected Overrides Sub OnBeforeCheck(ByVal e As TreeViewCancelEventArgs)
        Dim node As TreeNodePath = TryCast(e.Node, TreeNodePath)
        If node IsNot Nothing AndAlso Not node.Checked AndAlso DisabledFolders.Contains(node.Path) Then e.Cancel = True
        MyBase.OnBeforeCheck(e)
    End Sub

    Protected Overrides Sub OnAfterCheck(ByVal e As TreeViewEventArgs)
        MyBase.OnAfterCheck(e)
        If _cascading OrElse CheckboxBehaviorMode <> CheckboxBehaviorMode.CascadeAll Then Exit Sub
        _cascading = True
        Try
            CheckChildren(TryCast(e.Node, TreeNodePath), e.Node.Checked, MaxCheckDepth - 1)
        Finally
            _cascading = False
        End Try
    End Sub

    ''' <summary>Gives the nodes under a folder its state, down to levels below it (below 0: all).</summary>
    Private Sub CheckChildren(ByVal node As TreeNodePath, ByVal value As Boolean, ByVal levels As Integer)
        If node Is Nothing OrElse node.IsFile OrElse levels = 0 Then Exit Sub
        If value AndAlso Not node.Loaded Then LoadChildren(node)
        For Each child As TreeNode In node.Nodes
            child.Checked = value
            If child.Checked = value Then CheckChildren(TryCast(child, TreeNodePath), value, levels - 1)
        Next
    End Sub

    Protected Overrides Sub OnNodeMouseClick(ByVal e As TreeNodeMouseClickEventArgs)
        MyBase.OnNodeMouseClick(e)
        If e.Button = MouseButtons.Right AndAlso ContextMenuStripStandard IsNot Nothing Then
            NodeContextMenu = TryCast(e.Node, TreeNodePath)
            ContextMenuStripStandard.Show(Me, e.Location)
        End If
    End Sub

    ''' <summary>DrawMode OwnerDrawText: the node text is drawn here, highlighted when selected.</summary>
    Protected Overrides Sub OnDrawNode(ByVal e As DrawTreeNodeEventArgs)
        Dim selected As Boolean = (e.State And TreeNodeStates.Selected) <> 0
        If selected Then e.Graphics.FillRectangle(Drawing.SystemBrushes.Highlight, e.Bounds)
        TextRenderer.DrawText(e.Graphics, e.Node.Text, Font, e.Bounds, If(selected, Drawing.SystemColors.HighlightText, ForeColor), TextFormatFlags.VerticalCenter)
        MyBase.OnDrawNode(e)
    End Sub
End Class
