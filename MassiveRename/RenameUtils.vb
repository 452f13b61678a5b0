' Renames and renumbers files that match the provider's mask across one or more directory trees,
' driven either by checked nodes of a folder-browser tree or by a plain source and target
' directory. Callers run DoWork(0) first, which walks the trees, fills FileList and counts
' folders. They then run DoWork(1), which walks them again, gives each chosen file a zero-padded
' running number and moves it into a mirrored target tree. That pass may instead encrypt or
' decrypt the file, and it finally tags each folder with the range of numbers it received. Both
' passes share the running counter, CurrNewName and the optional BackgroundWorker, which receives
' a RenameProgressArgs with every ReportProgress call. The rename pass divides by FileList.Count,
' so the search pass must come first.
Imports Cryptor
Imports Raccoom.Windows.Forms
Imports System.IO
Imports System.Windows.Forms
Imports System.Collections.Specialized

Public Class RenameUtils
    ''' <summary>
    ''' Exposes the single EncryptionWorker that EncryptFile and DecryptFile reuse for every file.
    ''' </summary>
    Public ReadOnly Property EncDec() As EncryptionWorker
        Get
            Return _encdec
        End Get
    End Property


    'Directory listing Provider object, set from parent form.
    Public Provider As TreeViewFolderBrowserDataProviderShell32
    ''' <summary>
    ''' Paths of the tree roots to process; when empty, both passes fall back to SourceDir, and the
    ''' rename pass also uses TargetDir. The search pass may remove a root from this collection.
    ''' </summary>
    Private _rootFolders As StringCollection
    ''' <summary>
    ''' Integer-keyed text lookup, used only in folders whose names contain "mct", to append text to
    ''' file and folder names.
    ''' </summary>
    Private _dCourses As DictValStrings
    Private _encdec As New EncryptionWorker

    Public Sub New()
        _rootFolders = New StringCollection
        ' The lookup file is read from the application's startup folder when the object is
        ' constructed.
        _dCourses = New DictValStrings(Path.Combine(Application.StartupPath, "mct_courses.txt"))
    End Sub

    Public Property RootFolders() As StringCollection
        Get
            Return _rootFolders
        End Get
        Set(ByVal value As StringCollection)
            _rootFolders = value
        End Set
    End Property

    Private _sourceDir As String
    Public Property SourceDir() As String
        Get
            Return _sourceDir
        End Get
        Set(ByVal value As String)
            _sourceDir = value
        End Set
    End Property
    Private _targetDir As String
    Public Property TargetDir() As String
        Get
            Return _targetDir
        End Get
        Set(ByVal value As String)
            _targetDir = value
        End Set
    End Property
    Private _testMode As Boolean
    Public Property TestMode() As Boolean
        Get
            Return _testMode
        End Get
        Set(ByVal value As Boolean)
            _testMode = value
        End Set
    End Property

    Private _Encrypt As Boolean
    Public Property Encrypt() As Boolean
        Get
            Return _Encrypt
        End Get
        Set(ByVal value As Boolean)
            _Encrypt = value
        End Set
    End Property

    Private _decrypt As Boolean
    Public Property Decrypt() As Boolean
        Get
            Return _decrypt
        End Get
        Set(ByVal value As Boolean)
            _decrypt = value
        End Set
    End Property

    Private _fileMask As String
    Private _fileMaskAr() As String
    Public Property FileMask() As String
        Get
            Return _fileMask
        End Get
        Set(ByVal Value As String)
            _fileMask = Value
            ' The mask is split on commas, so "*.mp3,*.wav" gives two entries.
            _fileMaskAr = Value.Split(","c)
        End Set
    End Property
    Private _treeView As TreeViewFolderBrowser
    Public Property TreeViewFolderBrowser() As TreeViewFolderBrowser
        Get
            Return _treeView
        End Get
        Set(ByVal Value As TreeViewFolderBrowser)
            _treeView = Value
        End Set
    End Property
    ''' <summary>
    ''' Width of the zero padding used by GetFormatString for file and folder numbers.
    ''' </summary>
    Private _numDigits As Integer
    Public Property NumDigits() As Integer
        Get
            Return _numDigits
        End Get
        Set(ByVal Value As Integer)
            _numDigits = Value
        End Set
    End Property
    Private _renameFolders As Boolean
    Public Property RenameFolders() As Boolean
        Get
            Return _renameFolders
        End Get
        Set(ByVal Value As Boolean)
            _renameFolders = Value
        End Set
    End Property
    ''' <summary>
    ''' A value of 0 puts the number range before the folder name; any other value puts it after.
    ''' </summary>
    Private _renameFolderType As Integer
    Public Property RenameFolderType() As Integer
        Get
            Return _renameFolderType
        End Get
        Set(ByVal Value As Integer)
            _renameFolderType = Value
        End Set
    End Property
    Private _startNumber As Integer
    Public Property StartNumber() As Integer
        Get
            Return _startNumber
        End Get
        Set(ByVal Value As Integer)
            _startNumber = Value
        End Set
    End Property
    ''' <summary>
    ''' Denominator for search-pass progress; while it is 0, that progress stays 0.
    ''' </summary>
    Private _numChecked As Integer
    Public Property NumChecked() As Integer
        Get
            Return _numChecked
        End Get
        Set(ByVal Value As Integer)
            _numChecked = Value
        End Set
    End Property

    Private _worker As System.ComponentModel.BackgroundWorker
    Public Property Worker() As System.ComponentModel.BackgroundWorker
        Get
            Return _worker
        End Get
        Set(ByVal Value As System.ComponentModel.BackgroundWorker)
            _worker = Value
        End Set
    End Property

    ''' <summary>
    ''' Set whenever Worker is set, because a cancellation seen during renaming writes Cancel on it.
    ''' </summary>
    Private _dweArgs As System.ComponentModel.DoWorkEventArgs
    Public Property DweArgs() As System.ComponentModel.DoWorkEventArgs
        Get
            Return _dweArgs
        End Get
        Set(ByVal Value As System.ComponentModel.DoWorkEventArgs)
            _dweArgs = Value
        End Set
    End Property

    Private _currWorkType As Integer
    Public ReadOnly Property CurrWorkType() As Integer
        Get
            Return _currWorkType
        End Get
    End Property

    'worktype can be either search or rename             
    Public Sub DoWork(ByVal workType As Integer)
        ' Any work type other than 0 or 1 only records the value and does nothing else.
        _currWorkType = workType
        Select Case workType
            Case 0  'searching, fill FileList
                Me.FindAllFilesOfMaskInDir()
            Case 1  'renaming, work through FileList
                Me.RenameAllFilesOfMask()
        End Select
    End Sub

    ''' <summary>
    ''' Last name computed by either pass, for a file or folder. Each step overwrites it, and it is
    ''' handed to the progress report.
    ''' </summary>
    Public CurrNewName As String

    ''' <summary>
    ''' Running number for the next file. It is reset only at the start of RenameAllFilesOfMask, so
    ''' numbering continues across every root and folder.
    ''' </summary>
    Private _iFile As Integer 'which file are we on
    ''' <summary>
    ''' User state passed with each ReportProgress call; Node is Nothing when no tree is in use.
    ''' </summary>
    Public Class RenameProgressArgs
        Public Node As TreeNodePath
        Public NewName As String
        Public Sub New(ByVal n As TreeNodePath, ByVal newn As String)
            Node = n
            NewName = newn
        End Sub
    End Class
    Public Sub RenameAllFilesOfMask()

        _iFile = Me.StartNumber
        If _rootFolders.Count > 0 Then
            Dim d2 As DirectoryInfo
            Dim n1 As TreeNodePath
            Dim s As String
            Dim e As StringEnumerator = _rootFolders.GetEnumerator
            Do While e.MoveNext
                s = e.Current
                Dim d1 As DirectoryInfo
                d1 = New DirectoryInfo(s)
                ' In root-folder mode, source and target are the same folder, so files are renamed
                ' in place. A separate DirectoryInfo is kept for the target because a later MoveTo
                ' on it changes its path.
                d2 = New DirectoryInfo(s)
                n1 = TreeViewFolderBrowser.GetRootNode(s)
                renameAllFilesOfMaskRecursive(d1, d2, n1)
            Loop
        Else
            ' Without root folders, files move from the SourceDir tree into a mirrored TargetDir
            ' tree.
            Dim d1 As New DirectoryInfo(Me._sourceDir)
            Dim d2 As New DirectoryInfo(Me._targetDir)
            renameAllFilesOfMaskRecursive(d1, d2, Nothing)
        End If
    End Sub

    Private Function GetFormatString(ByVal iNum As Integer) As String
        ' Builds a composite-format item; with iNum 0 and NumDigits 3 it yields "{0:000}", which
        ' formats 7 as "007".
        Return "{" & iNum & ":" & StrDup(Me.NumDigits, "0"c) + "}"
    End Function

    Private Sub renameAllFilesOfMaskRecursive(ByVal d1 As DirectoryInfo, ByVal d2 As DirectoryInfo, ByVal n1 As TreeNodePath)
        'move all files from dir1 to dir2, applying renumber
        Dim pct As Integer
        Dim num As Integer
        Dim newName As String
        Dim fi As FileInfo
        Dim currNode As TreeNodePath
        Dim nameFormat As String
        ' Captured before the subfolders are processed, so a folder's range also covers the
        ' numbers given to files in its subfolders.
        Dim iStart As Integer = _iFile

        Dim s As String

        Dim d3 As DirectoryInfo
        Dim n2 As TreeNodePath

        ' Children go first so this folder is renamed only after everything inside it has been
        ' handled. With no tree node (SourceDir and TargetDir in place of root folders), every
        ' folder and every file of the mask is taken, as if checked.
        For Each d3 In d1.GetDirectories
            n2 = n1?.GetChildNode(d3.Name, False)
            ' The target tree is mirrored for every subfolder, including unchecked ones. Mono's
            ' CreateSubdirectory refuses the root "/", so the folder is created by its full path.
            Dim d4 As DirectoryInfo = Directory.CreateDirectory(Path.Combine(d2.FullName, d3.Name))
            If n1 Is Nothing Then
                Me.renameAllFilesOfMaskRecursive(d3, d4, Nothing)
            ElseIf n2 IsNot Nothing Then
                ' A subfolder that is unchecked and has no checked descendants is skipped
                ' entirely, though its mirror folder was already created.
                If n2.Checked OrElse n2.HasChildNodesChecked() Then
                    Me.renameAllFilesOfMaskRecursive(d3, d4, n2)
                End If
            End If
        Next

        If n1 Is Nothing OrElse n1.Checked OrElse n1.HasChildNodesChecked() Then
            For Each fi In d1.GetFiles
                ' Cancellation is checked before each file; returning here skips this folder's
                ' remaining files and its folder rename.
                If Worker IsNot Nothing AndAlso Worker.CancellationPending Then
                    DweArgs.Cancel = True
                    Exit Sub
                End If
                If Not Me.isFileOfFileMask(fi) Then  'file is out target
                    Continue For
                End If

                ' The second argument selects a file node, unlike the folder lookups, which pass
                ' False.
                currNode = n1?.GetChildNode(fi.Name, True)
                If n1 Is Nothing OrElse (currNode IsNot Nothing AndAlso currNode.Checked) Then
                    ' With StartNumber 1, _iFile 6 and 20 files found by the search pass, this
                    ' gives 25. The cap guards against finding more files here than the search
                    ' pass counted.
                    pct = CInt(((_iFile - Me.StartNumber) * 100) / Me.FileList.Count)
                    If pct > 100 Then pct = 100
                    Dim sCurrNameNoExt As String = Path.GetFileNameWithoutExtension(fi.Name)
                    Dim sCurrExt As String = fi.Extension
                    ' With NumDigits 3, _iFile 7 and "song.mp3", the new name is "(007) song.mp3".
                    nameFormat = "(" & Me.GetFormatString(0) & ") {1}{2}"
                    Me.CurrNewName = String.Format(nameFormat, Me._iFile, sCurrNameNoExt, sCurrExt)
                    If Not Me.TestMode Then
                        If Me.Encrypt Then
                            Me.EncryptFile(fi, d2)
                        ElseIf Me.Decrypt Then
                            Me.DecryptFile(fi, d2)
                        Else
                            ' In a folder whose name contains "mct" (any case), Val reads the
                            ' leading number of the file name, so "12 intro.avi" gives 12. If that
                            ' key exists and its text is not already in the name, the name becomes
                            ' "12 intro <text>.avi" instead of the numbered one.
                            If d1.Name.ToLower.Contains("mct") Then
                                num = CInt(Val(fi.Name))
                                If num > 0 AndAlso Me._dCourses.ContainsKey(num) Then
                                    s = Me._dCourses.Item(num)
                                    If Not sCurrNameNoExt.Contains(s) Then
                                        Me.CurrNewName = sCurrNameNoExt & " " & s & sCurrExt
                                    End If
                                End If
                            End If

                            ' The comparison ignores case, so a change of case alone does not
                            ' rename. When a file of the new name already exists, the move is
                            ' skipped silently, but the counter still advances.
                            If String.Compare(fi.Name, Me.CurrNewName, True) <> 0 Then
                                'only rename if actual name is different
                                newName = System.IO.Path.Combine(d2.FullName, Me.CurrNewName)
                                If Not File.Exists(newName) Then
                                    fi.MoveTo(newName)
                                End If
                            End If
                        End If
                    Else
                        ' In test mode no file is touched; the name is still computed, reported
                        ' and counted.
                        System.Threading.Thread.Sleep(50)
                    End If

                    Dim rpa As New RenameProgressArgs(currNode, Me.CurrNewName)
                    If Worker IsNot Nothing Then
                        Worker.ReportProgress(pct, rpa)
                    End If
                    Me._iFile += 1
                End If

            Next
            Dim iEnd As Integer = _iFile
            ' iEnd is one past the last number given in this folder and its subfolders.
            RenameFolder(d1, d2, n1, iStart, iEnd, pct)

        End If
    End Sub
    Public Sub EncryptFile(ByVal fi As FileInfo, ByVal d2 As DirectoryInfo)
        Me._encdec.SetData(fi.FullName, True, True)  'encrypting
        Me.CurrNewName = Path.GetFileName(Me._encdec.OutputFile)
        Me._encdec.TransformFile()
    End Sub

    Public Sub DecryptFile(ByVal fi As FileInfo, ByVal d2 As DirectoryInfo)
        Me._encdec.SetData(fi.FullName, False, True)  'decrypting
        Me._encdec.TransformFile()
        ' Unlike EncryptFile, the output name is read only after the transform has run.
        Me.CurrNewName = Path.GetFileName(Me._encdec.OutputFile)
    End Sub

    Public Sub RenameFolder(ByVal d1 As DirectoryInfo, ByVal d2 As DirectoryInfo, ByVal n1 As TreeNodePath, ByVal iStart As Integer, ByVal iEnd As Integer, ByVal pctProg As Integer)
        Dim cFormatted As String
        'now do the folder
        Me.CurrNewName = ""
        ' Needs folder renaming turned on, the folder itself checked (checked descendants are not
        ' enough) and at least one file numbered under it.
        If Me.RenameFolders AndAlso (n1 Is Nothing OrElse n1.Checked) AndAlso iEnd > iStart Then
            Dim nameFormat As String = String.Format("{0},{1}", Me.GetFormatString(0), Me.GetFormatString(1))
            ' With iStart 1, iEnd 13 and NumDigits 2, this gives "[01,12]"; type 0 then makes
            ' "[01,12] Photos".
            cFormatted = String.Format("[" & nameFormat & "]", iStart, iEnd - 1)
            If Me.RenameFolderType = 0 Then
                Me.CurrNewName = cFormatted & " " & d1.Name
            Else
                Me.CurrNewName = d1.Name & " " & cFormatted
            End If
        End If

        ' Inside a parent whose name contains "mct", the lookup text appended to the folder name
        ' replaces any range name built above.
        If d1.Parent IsNot Nothing AndAlso d1.Parent.Name.ToLower.Contains("mct") Then
            Dim num As Integer = CInt(Val(d1.Name))
            If num > 0 AndAlso Me._dCourses.ContainsKey(num) Then
                Dim s As String = Me._dCourses.Item(num)
                If Not d1.Name.Contains(s) Then
                    Me.CurrNewName = d1.Name & " " & s
                End If
            End If
        End If


        If Me.CurrNewName.Length > 0 Then
            ' The new path is built in the target folder's parent, so the target folder is renamed
            ' where it sits. An existing folder of that name blocks the move, but the new name is
            ' still reported.
            Dim newName As String = System.IO.Path.Combine(d2.Parent.FullName, Me.CurrNewName)
            If Not Directory.Exists(newName) Then
                d2.MoveTo(newName)
            End If
            Dim rpa1 As New RenameProgressArgs(n1, Me.CurrNewName)
            If Worker IsNot Nothing Then
                Worker.ReportProgress(pctProg, rpa1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Deletes files matching the mask everywhere under SourceDir and leaves folders in place.
    ''' RootFolders and tree checks are ignored, and test mode deletes nothing.
    ''' </summary>
    Public Sub DeleteAllInDir()
        Dim d1 As New DirectoryInfo(Me._sourceDir)
        delAllRec(d1)
    End Sub
    Private Sub delAllRec(ByVal d1 As DirectoryInfo)
        Dim fi As FileInfo

        For Each fi In d1.GetFiles
            If Me.isFileOfFileMask(fi) AndAlso Not Me.TestMode Then
                fi.Delete()
            End If
        Next

        Dim d2 As DirectoryInfo
        For Each d2 In d1.GetDirectories
            delAllRec(d2)
        Next

    End Sub

    Private Function isFileOfFileMask(ByVal fi As FileInfo) As Boolean
        ' Matching uses the provider's mask and include flag, not this class's FileMask, so
        ' Provider must be set before either pass or a delete.
        Return TreeViewFolderBrowserDataProviderShell32.IsFileOfFileMask(fi.FullName, Me.Provider.FileMask, Me.Provider.MaskInclude)
    End Function

    ''' <summary>
    ''' Full paths found by the search pass, without duplicates; the rename pass uses its count for
    ''' progress.
    ''' </summary>
    Private _fileList As New List(Of String)
    Public ReadOnly Property FileList() As List(Of String)
        Get
            Return _fileList
        End Get
    End Property

    Private _folderList As New List(Of String)
    ''' <summary>
    ''' NumFolders clamps the internal count to zero, since the search pass starts it at -1.
    ''' </summary>
    Private _iFolders As Integer = 0
    Public ReadOnly Property NumFolders() As Integer
        Get
            If _iFolders < 0 Then
                _iFolders = 0
            End If
            Return _iFolders
        End Get
    End Property

    Public Sub FindAllFilesOfMaskInDir()
        _fileList.Clear()
        _folderList.Clear()
        ' Starts at -1 so that the first folder recorded brings the count to 0.
        _iFolders = -1
        Dim d1 As DirectoryInfo
        If Me.RootFolders.Count = 0 Then
            d1 = New DirectoryInfo(Me._sourceDir)
            Me.findAllFilesOfMasksRec(d1, Nothing)
        Else
            Dim s() As String
            ' Roots are iterated over a copy because the catch block below may remove entries from
            ' RootFolders, and a StringEnumerator fails if its collection changes during
            ' enumeration.
            Dim rootsCopy As StringCollection = New StringCollection
            ReDim s(Me.RootFolders.Count - 1)
            Me.RootFolders.CopyTo(s, 0)
            rootsCopy.AddRange(s)
            Dim sNext As String
            Dim e As StringEnumerator = rootsCopy.GetEnumerator
            Do While e.MoveNext
                sNext = e.Current
                d1 = New DirectoryInfo(sNext)
                Dim n1 As TreeNodePath = TreeViewFolderBrowser.GetRootNode(sNext)
                Me.findAllFilesOfMasksRec(d1, n1)
            Loop
        End If

    End Sub
    Private Sub findAllFilesOfMasksRec(ByVal d1 As DirectoryInfo, ByVal n1 As TreeNodePath)
        Dim fi As FileInfo
        Dim currNode As TreeNodePath
        Dim pct As Integer
        Dim d2 As DirectoryInfo
        Dim n2 As TreeNodePath

        Try
            ' Only folders that are checked or have checked descendants are counted and scanned;
            ' with no tree node (SourceDir in place of root folders), every folder and file of the mask.
            If n1 Is Nothing OrElse n1.Checked OrElse n1.HasChildNodesChecked Then
                ' The folder list prevents a folder from being counted twice when roots overlap.
                If Not Me._folderList.Contains(d1.FullName) Then
                    Me._iFolders += 1
                    Me._folderList.Add(d1.FullName)
                End If

                For Each fi In d1.GetFiles
                    If Not Me.isFileOfFileMask(fi) Then  'file is out target
                        Continue For
                    End If

                    currNode = n1?.GetChildNode(fi.Name, True)
                    If n1 Is Nothing OrElse currNode IsNot Nothing Then
                        ' When n1 is set, this is reached only with a non-null currNode, so
                        ' Checked is read safely.
                        If n1 Is Nothing OrElse currNode.Checked Then
                            If Not _fileList.Contains(fi.FullName) Then
                                Me._fileList.Add(fi.FullName)
                                ' Progress is measured against NumChecked. Five found of 20
                                ' checked gives 25, capped at 100. With no tree it stays 0.
                                If Me.NumChecked > 0 Then pct = CInt((Me._fileList.Count * 100) / Me.NumChecked)
                                If pct > 100 Then pct = 100
                                Me.CurrNewName = fi.Name
                                Dim rpa As New RenameProgressArgs(currNode, Me.CurrNewName)
                                If Me.Worker IsNot Nothing Then
                                    Me.Worker.ReportProgress(pct, rpa)
                                End If
                            End If
                        End If
                    End If
                Next

            End If
            ' Subfolders are visited even when this folder's own files were not scanned; each
            ' checked subfolder is then handled on its own.
            For Each d2 In d1.GetDirectories
                n2 = n1?.GetChildNode(d2.Name, False)
                If n1 Is Nothing Then
                    Me.findAllFilesOfMasksRec(d2, Nothing)
                ElseIf n2 IsNot Nothing Then
                    If n2.Checked OrElse n2.HasChildNodesChecked Then
                        Me.findAllFilesOfMasksRec(d2, n2)
                    End If
                End If
            Next
        Catch ex As Exception
            ' Any exception ends the scan of this folder and its remaining subfolders. For an
            ' IOException whose node path is itself a root, that root is dropped, so the rename
            ' pass skips it.
            If TypeOf ex Is System.IO.IOException Then
                If n1 IsNot Nothing AndAlso Me.RootFolders.Contains(n1.Path) Then
                    Me.RootFolders.Remove(n1.Path)
                End If
            End If
        End Try

    End Sub

End Class
