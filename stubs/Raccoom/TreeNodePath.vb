' Stand-in for the tree node of the outside library Raccoom.Windows.Forms: a folder or file node
' that knows its path, with only the members that MassiveRename calls.

Public Class TreeNodePath
    Inherits TreeNode

    Public ReadOnly Property Path As String
    Public ReadOnly Property IsFile As Boolean
    ''' <summary>Whether the children of a folder node have been read.</summary>
    Friend Loaded As Boolean

    Public Sub New(ByVal path As String, ByVal isFile As Boolean)
        MyBase.New(If(System.IO.Path.GetFileName(path).Length > 0, System.IO.Path.GetFileName(path), path))
        Me.Path = path
        Me.IsFile = isFile
        Name = path
        ' A placeholder child makes the folder expandable until its children are read.
        If Not isFile Then Nodes.Add(New TreeNode())
    End Sub

    ''' <summary>The loaded child folder or file of that name, or Nothing.</summary>
    Public Function GetChildNode(ByVal name As String, ByVal isFile As Boolean) As TreeNodePath
        For Each child As TreeNode In Nodes
            Dim node As TreeNodePath = TryCast(child, TreeNodePath)
            If node IsNot Nothing AndAlso node.IsFile = isFile AndAlso System.IO.Path.GetFileName(node.Path) = name Then Return node
        Next
        Return Nothing
    End Function

    Public Function HasChildNodesChecked() As Boolean
        For Each child As TreeNode In Nodes
            Dim node As TreeNodePath = TryCast(child, TreeNodePath)
            If node IsNot Nothing AndAlso (node.Checked OrElse node.HasChildNodesChecked()) Then Return True
        Next
        Return False
    End Function
End Class
