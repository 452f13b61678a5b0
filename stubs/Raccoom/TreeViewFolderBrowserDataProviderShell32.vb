' Stand-in for the Shell32 data provider of the outside library Raccoom.Windows.Forms: it holds the
' tree's file settings and matches file masks, with only the members that MassiveRename calls.

Public Class TreeViewFolderBrowserDataProviderShell32
    ''' <summary>Kept only: the tree has no shell context menu here.</summary>
    Public Property EnableContextMenu As Boolean
    Public Property ShowFiles As Boolean
    ''' <summary>Comma-separated wildcards such as *.txt,*.pdf; Nothing or empty lets every file in.</summary>
    Public Property FileMask As String
    Public Property MaskInclude As Boolean

    ''' <summary>A file whose name fits the mask gives include, any other Not include.</summary>
    Public Shared Function IsFileOfFileMask(ByVal path As String, ByVal mask As String, ByVal include As Boolean) As Boolean
        If String.IsNullOrEmpty(mask) Then Return True
        Dim name As String = System.IO.Path.GetFileName(path)
        For Each part As String In mask.Split(","c)
            Dim wildcard As String = part.Trim()
            ' As on Windows, *.* fits every name, with or without a dot.
            If wildcard = "*.*" Then wildcard = "*"
            Dim pattern As String = "^" & Regex.Escape(wildcard).Replace("\*", ".*").Replace("\?", ".") & "$"
            If wildcard.Length > 0 AndAlso Regex.IsMatch(name, pattern, RegexOptions.IgnoreCase) Then Return include
        Next
        Return Not include
    End Function
End Class
