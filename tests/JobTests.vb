''' <summary>
''' One test for each job of the program, through Form1 as a user works it, on folders made here.
''' </summary>
<TestFixture()> Public Class JobTests
    ''' <summary>
    ''' Each test gets its own folder, named from a new GUID, so no test sees the files, renames or
    ''' ciphers of another.
    ''' </summary>
    Private _root As String

    <SetUp()> Public Sub MakeFolder()
        ' The "N" format writes the GUID as 32 hex digits with no hyphens.
        _root = Path.Combine(Path.GetTempPath(), "massiverename-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(_root)
    End Sub

    <TearDown()> Public Sub DeleteFolder()
        ' Deleting with True takes everything the test left under the folder, renamed, encrypted
        ' or not.
        Directory.Delete(_root, True)
    End Sub

    ''' <summary>Makes the files under the test's folder, each holding its own name; a name ending in / is a folder.</summary>
    Private Sub Make(ByVal ParamArray files As String())
        ' Each entry is a path relative to the test's folder, with "/" between levels, as in
        ' "sub/c.txt".
        For Each f As String In files
            Dim full As String = Path.Combine(_root, f)
            ' The parent folder is made first. For "top/empty/" the trailing slash makes
            ' GetDirectoryName give "top/empty" itself, so the folder is made and, by the next
            ' line, no file.
            Directory.CreateDirectory(Path.GetDirectoryName(full))
            ' A file's text is its own relative path, so the decrypt test can tell "sub/b.txt"
            ' from "a.txt" after the round trip.
            If Not f.EndsWith("/") Then File.WriteAllText(full, f)
        Next
    End Sub

    Private Function FileNames(ByVal folder As String) As String()
        ' Only files are listed, sorted by name, so EqualTo checks don't hang on the order the
        ' file system returns.
        Return Directory.GetFiles(folder).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(n) n).ToArray()
    End Function

    Private Shared Function Names(ByVal comboBox As ComboBox) As String()
        ' The drop-downs are bound to NameValueList, so their items are NameValue objects and the
        ' shown text is Name.
        Return comboBox.Items.Cast(Of MassiveRename.NameValue)().Select(Function(n) n.Name).ToArray()
    End Function

    <Test()> Public Sub Start_OpensWithTreeAndDropDownsFilled()
        Using d As New Driver()
            Assert.That(d.Messages, [Is].Empty)
            ' GetFileName("/") is empty, so the root node of the drive "/" shows its whole path as
            ' its text.
            Assert.That(d.Form.treeFolders.Nodes(0).Text, [Is].EqualTo("/"))
            Assert.That(Names(d.Form.cbCheckDepth), [Is].EqualTo({"Unlimited", "2 levels", "3 levels", "4 levels", "5 levels", "6 levels", "7 levels", "8 levels", "9 levels", "10 levels"}))
            ' Index 3 is "4 levels", and the test expects that number to reach the tree as
            ' MaxCheckDepth.
            d.Form.cbCheckDepth.SelectedIndex = 3
            Assert.That(d.Form.treeFolders.MaxCheckDepth, [Is].EqualTo(4))
            Assert.That(Names(d.Form.cbFileMaskType), [Is].EqualTo({"No mask", "Include files of the mask", "Exclude files of the mask"}))
            Assert.That(d.Form.cbRenameType.Items.Count, [Is].EqualTo(2))
        End Using
    End Sub

    <Test()> Public Sub Browse_MaskTypeFiltersFilesAlsoAfterReload()
        Make("a.txt", "b.pdf", "sub/c.txt")
        Using d As New Driver()
            d.Form.txtFileMask.Text = "*.txt"
            ' Index 2 excludes the mask: with "*.txt" the node keeps b.pdf and drops a.txt;
            ' folders such as "sub" are never filtered, and subfolders come before files.
            d.Form.cbFileMaskType.SelectedIndex = 2
            Dim node As TreeNodePath = d.NodeAt(_root)
            Assert.That(Driver.ChildTexts(node), [Is].EqualTo({"sub", "b.pdf"}))
            d.Form.treeFolders.SelectedNode = node
            ' Switching to include on the selected node is expected to reload its children at
            ' once, turning the list into "sub" and a.txt.
            d.Form.cbFileMaskType.SelectedIndex = 1
            Assert.That(Driver.ChildTexts(node), [Is].EqualTo({"sub", "a.txt"}))
            ' Start reads the tree anew, so the node is fetched again through NodeAt and must
            ' still show the include filter.
            d.Form.btnStart.PerformClick()
            Assert.That(Driver.ChildTexts(d.NodeAt(_root)), [Is].EqualTo({"sub", "a.txt"}))
        End Using
    End Sub

    <Test()> Public Sub Browse_ContextMenuExpandsCollapsesAndRefreshes()
        Make("a.txt", "sub/deep/c.txt")
        Using d As New Driver()
            Dim node As TreeNodePath = d.NodeAt(_root)
            node.Collapse()
            ' Setting NodeContextMenu here does what a right click on the node would before the
            ' menu opens.
            d.Form.treeFolders.NodeContextMenu = node
            d.Form.ToolStripMenuItemExpandAll.PerformClick()
            Assert.That(node.GetChildNode("sub", False).GetChildNode("deep", False).IsExpanded, [Is].True)
            d.Form.ToolStripMenuItemCollapseAll.PerformClick()
            Assert.That(node.IsExpanded, [Is].False)
            Make("new.txt")
            d.Form.ToolStripMenuItemRefresh.PerformClick()
            ' Refresh reads the folder again; the ordinal sort places "a.txt" before "new.txt".
            Assert.That(Driver.ChildTexts(node), [Is].EqualTo({"sub", "a.txt", "new.txt"}))
        End Using
    End Sub

    <Test()> Public Sub Check_RecursiveChecksDownToDepthAndOffOnlyTheFolder()
        Make("a.txt", "sub/b.txt", "sub/deep/c.txt")
        Using d As New Driver()
            Dim node As TreeNodePath = d.NodeAt(_root)
            ' With the default settings, checking a folder cascades down to its files, loading
            ' unread folders on the way.
            node.Checked = True
            Dim deep As TreeNodePath = node.GetChildNode("sub", False).GetChildNode("deep", False)
            Assert.That(deep.GetChildNode("c.txt", True).Checked, [Is].True)
            node.Checked = False
            Assert.That(deep.GetChildNode("c.txt", True).Checked, [Is].False)

            ' Index 1 is "2 levels": the cascade starts with MaxCheckDepth 2, so CheckChildren
            ' gets 1 level, checks the children of the folder and stops at 0 before "deep".
            d.Form.cbCheckDepth.SelectedIndex = 1
            node.Checked = True
            Assert.That(node.GetChildNode("sub", False).Checked, [Is].True)
            Assert.That(deep.Checked, [Is].False)
            node.Checked = False

            ' With the recursive check off, only the clicked folder is checked: NumChecked counts
            ' just that node.
            d.Form.chkRecursiveCheck.Checked = False
            node.Checked = True
            Assert.That(node.GetChildNode("a.txt", True).Checked, [Is].False)
            Assert.That(d.Form.treeFolders.NumChecked, [Is].EqualTo(1))
        End Using
    End Sub

    <Test()> Public Sub Renumber_RenamesCheckedFilesFromTheStartNumber()
        Make("a.txt", "b.txt", "sub/c.txt", "skip/d.txt")
        Using d As New Driver()
            d.Form.udStartNumber.Value = 1
            Dim node As TreeNodePath = d.NodeAt(_root)
            node.Checked = True
            ' The cascade has checked "skip" and its file; unchecking the folder after it cascades
            ' off again, so d.txt is left out.
            node.GetChildNode("skip", False).Checked = False
            d.Form.treeFolders.SelectedNode = node
            ' btnUnzip is the button that scans and renames here; Run answers the list dialog and
            ' waits for the end of the run.
            d.Run(d.Form.btnUnzip)
            Assert.That(d.ItemsFound.Length, [Is].EqualTo(3))
            Assert.That(d.ItemsLabel, Does.StartWith("3 files"))
            ' Subfolders are numbered before the files beside them.
            Assert.That(FileNames(Path.Combine(_root, "sub")), [Is].EqualTo({"(0001) c.txt"}))
            Dim renamed As String() = FileNames(_root)
            ' With the reset settings a number takes four digits, so "(0002) " is seven
            ' characters. The two files beside "sub" take 2 and 3 in either order.
            Assert.That(renamed.Select(Function(n) n.Substring(0, 7)), [Is].EquivalentTo({"(0002) ", "(0003) "}))
            Assert.That(renamed.Select(Function(n) n.Substring(7)), [Is].EquivalentTo({"a.txt", "b.txt"}))
            Assert.That(FileNames(Path.Combine(_root, "skip")), [Is].EqualTo({"d.txt"}))
            ' The tree node is expected to be read again after the run, so it shows the new names.
            Assert.That(Driver.ChildTexts(node), Has.Member(renamed(0)))
            Assert.That(d.Form.tsPB1.Visible, [Is].False)
        End Using
    End Sub

    <Test()> Public Sub FolderLabels_GiveEachCheckedFolderItsRange()
        Make("top/w.txt", "top/s/x.txt", "top/s/y.txt", "top/empty/", "after/z.txt")
        Using d As New Driver()
            d.Form.udStartNumber.Value = 1
            d.Form.chkRenameFolders.Checked = True
            d.NodeAt(Path.Combine(_root, "top")).Checked = True
            d.Run(d.Form.btnUnzip)
            ' w, x and y give three numbers in "top"; "s" is numbered first, so x and y are 1 and
            ' 2 and "s" is labelled [0001,0002].
            Assert.That(Directory.Exists(Path.Combine(_root, "[0001,0003] top", "[0001,0002] s")), [Is].True)
            ' A folder that got no number keeps its name.
            Assert.That(Directory.Exists(Path.Combine(_root, "[0001,0003] top", "empty")), [Is].True)

            ' Index 1 of the rename type puts the range after the folder name; numbering starts
            ' again at 1 on the second run.
            d.Form.cbRenameType.SelectedIndex = 1
            d.NodeAt(Path.Combine(_root, "after")).Checked = True
            d.Run(d.Form.btnUnzip)
            Assert.That(Directory.Exists(Path.Combine(_root, "after [0001,0001]")), [Is].True)
        End Using
    End Sub

    <Test()> Public Sub CourseTitles_AreAppendedInMctFolders()
        Make("courses mct/2272 intro.txt", "courses mct/notes.txt", "courses mct/2779 labs/lab.txt")
        ' The titles are read from the same course list the program is expected to use, so the
        ' test doesn't depend on the text of any title.
        Dim courses As New DictValStrings(Path.Combine(Application.StartupPath, "mct_courses.txt"))
        Using d As New Driver()
            d.NodeAt(Path.Combine(_root, "courses mct")).Checked = True
            d.Run(d.Form.btnUnzip)
            Dim folder As String = Path.Combine(_root, "courses mct")
            ' The title is put before the extension of a file whose name starts with a course
            ' number; notes.txt may take 1 or 2, as the order within the folder isn't fixed.
            Assert.That(FileNames(folder), [Is].EqualTo({"(0001) notes.txt", "2272 intro " & courses(2272) & ".txt"}).Or.EqualTo({"(0002) notes.txt", "2272 intro " & courses(2272) & ".txt"}))
            Assert.That(FileNames(Path.Combine(folder, "2779 labs " & courses(2779))), [Is].EqualTo({"(0000) lab.txt"}))
        End Using
    End Sub

    <Test()> Public Sub Cancel_InTheListChangesNothingAndDuringARunStopsIt()
        ' Range(10, 30) gives f10 to f39; all have two digits, so their sorted names match the
        ' array's order.
        Dim files As String() = Enumerable.Range(10, 30).Select(Function(i) "f" & i & ".txt").ToArray()
        Make(files)
        Using d As New Driver()
            d.NodeAt(_root).Checked = True
            d.AnswerItems = DialogResult.Cancel
            d.Run(d.Form.btnUnzip)
            ' Cancelling the list must leave every file as it was.
            Assert.That(FileNames(_root), [Is].EqualTo(files))

            ' Encrypting is slow enough to be cancelled halfway.
            d.AnswerItems = DialogResult.OK
            d.ItemsLabel = Nothing
            d.Password = "secret"
            d.Form.btnEncrypt.PerformClick()
            ' Waiting for both the answered list and a running job makes the next click land in
            ' the middle of the run.
            Driver.Pump(Function() d.ItemsLabel IsNot Nothing AndAlso d.Form.IsWorking)
            ' A click on the start button while a run is going is expected to cancel it and show
            ' the WorkCanceled message.
            d.Form.btnUnzip.PerformClick()
            Driver.Pump(Function() d.Messages.Count > 0)
            Assert.That(d.Messages, [Is].EqualTo({Global.MassiveRename.My.Resources.WorkCanceled}))
            Assert.That(FileNames(_root).Count(Function(n) n.EndsWith(".txt")), [Is].GreaterThan(0))
            ' The next Start renames and encrypts no further file.
            Dim encrypted As Integer = FileNames(_root).Count(Function(n) n.EndsWith(".enc"))
            d.Run(d.Form.btnUnzip)
            ' Renaming after the cancel must encrypt nothing; the .enc count stays as the cancel
            ' left it.
            Assert.That(FileNames(_root).Count(Function(n) n.EndsWith(".enc")), [Is].EqualTo(encrypted))
        End Using
    End Sub

    Private Shared Sub EncryptAll(ByVal d As Driver, ByVal folder As TreeNodePath)
        ' Checking cascades to every file under the folder; the password is set before the click
        ' so the timer can type it into the dialog.
        folder.Checked = True
        d.Form.treeFolders.SelectedNode = folder
        d.Password = "secret"
        d.Run(d.Form.btnEncrypt)
    End Sub

    <Test()> Public Sub Encrypt_ReplacesEachCheckedFileByItsCipher()
        Make("a.txt", "sub/b.txt")
        Using d As New Driver()
            Dim node As TreeNodePath = d.NodeAt(_root)
            ' Nothing makes the driver cancel the password dialog; no run may start then.
            d.Password = Nothing
            d.Form.btnEncrypt.PerformClick()
            Driver.Pump(Function() d.PasswordsAsked = 1)
            Assert.That(d.Form.IsWorking, [Is].False)
            EncryptAll(d, node)
            ' Each file is replaced by its cipher under the old name plus ".enc", as the input is
            ' deleted once the output is written.
            Assert.That(FileNames(_root), [Is].EqualTo({"a.txt.enc"}))
            Assert.That(FileNames(Path.Combine(_root, "sub")), [Is].EqualTo({"b.txt.enc"}))
            ' The plain text of a.txt is its own name, so finding no "a.txt" in the cipher shows
            ' the content was changed.
            Assert.That(File.ReadAllText(Path.Combine(_root, "a.txt.enc")), Does.Not.Contain("a.txt"))
            Assert.That(Driver.ChildTexts(node), Has.Member("a.txt.enc"))
        End Using
    End Sub

    <Test()> Public Sub Decrypt_RestoresFilesOnlyWithTheirPassword()
        Make("a.txt", "sub/b.txt")
        Using d As New Driver()
            Dim node As TreeNodePath = d.NodeAt(_root)
            EncryptAll(d, node)
            Dim cipher As Byte() = File.ReadAllBytes(Path.Combine(_root, "a.txt.enc"))

            ' The encrypted files are checked anew, as the tree was read again.
            node.Checked = False
            node.Checked = True
            d.Password = "wrong"
            ' A wrong password fails the HMAC check before any output is written, so one message
            ' shows and the cipher is byte for byte the same.
            d.Run(d.Form.btnDecrypt)
            Assert.That(d.Messages, Has.Count.EqualTo(1))
            Assert.That(File.ReadAllBytes(Path.Combine(_root, "a.txt.enc")), [Is].EqualTo(cipher))

            node.Checked = False
            node.Checked = True
            d.Password = "secret"
            d.Run(d.Form.btnDecrypt)
            ' Decrypting takes ".enc" off the name and deletes the cipher, giving back a.txt with
            ' its first text.
            Assert.That(FileNames(_root), [Is].EqualTo({"a.txt"}))
            Assert.That(File.ReadAllText(Path.Combine(_root, "a.txt")), [Is].EqualTo("a.txt"))
            Assert.That(File.ReadAllText(Path.Combine(_root, "sub", "b.txt")), [Is].EqualTo("sub/b.txt"))
        End Using
    End Sub

    <Test()> Public Sub Settings_AreSavedOnCloseAndShownAtTheNextStart()
        Using d As New Driver()
            d.Form.txtFileMask.Text = "*.pdf"
            d.Form.udNumDigits.Value = 3
            d.Form.cbFileMaskType.SelectedIndex = 2
            d.Form.cbRenameType.SelectedIndex = 1
            d.Form.cbCheckDepth.SelectedIndex = 4
            d.Form.chkRenameFolders.Checked = True
            d.Form.chkRecursiveCheck.Checked = False
        End Using
        ' Reload reads the saved values back, and resetSettings:=False keeps them for the new
        ' window.
        Global.My.MySettings.Default.Reload()
        Using d As New Driver(resetSettings:=False)
            Assert.That(d.Form.txtFileMask.Text, [Is].EqualTo("*.pdf"))
            Assert.That(d.Form.udNumDigits.Value, [Is].EqualTo(3))
            Assert.That(d.Form.cbFileMaskType.SelectedIndex, [Is].EqualTo(2))
            Assert.That(d.Form.cbRenameType.SelectedIndex, [Is].EqualTo(1))
            Assert.That(d.Form.cbCheckDepth.SelectedIndex, [Is].EqualTo(4))
            Assert.That(d.Form.chkRenameFolders.Checked, [Is].True)
            Assert.That(d.Form.chkRecursiveCheck.Checked, [Is].False)
        End Using
    End Sub

    <Test()> Public Sub HomePage_OpensTheAddressInTheBrowser()
        ' A stand-in for the desktop's opener writes down what it was given.
        File.WriteAllText(Path.Combine(_root, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" > """ & _root & "/opened""" & vbLf)
        ' The script can only be run from PATH once chmod has made it executable.
        Process.Start("chmod", "+x " & Path.Combine(_root, "xdg-open")).WaitForExit()
        Dim oldPath As String = Environment.GetEnvironmentVariable("PATH")
        ' The test's folder goes first in PATH, so the desktop's open call finds this script
        ' before any other.
        Environment.SetEnvironmentVariable("PATH", _root & ":" & oldPath)
        Try
            Using d As New Driver()
                ' OnLinkClicked is protected, so reflection calls it with the first link, as a
                ' click on the link would.
                GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(d.Form.LinkLabel1, {New LinkLabelLinkClickedEventArgs(d.Form.LinkLabel1.Links(0))})
                Driver.Pump(Function() File.Exists(Path.Combine(_root, "opened")))
            End Using
        Finally
            ' PATH is put back in Finally, even when the window fails to open the link.
            Environment.SetEnvironmentVariable("PATH", oldPath)
        End Try
        Assert.That(File.ReadAllText(Path.Combine(_root, "opened")).Trim(), [Is].EqualTo("http://project-home.example/"))
    End Sub

    <Test()> Public Sub RenameUtils_TestModeReportsNumbersAndDeleteAllInDirDeletesTheMask()
        Make("a.txt", "b.txt", "sub/c.tmp", "d.tmp")
        Using d As New Driver()
            d.NodeAt(_root).Checked = True
            ' TestMode with two digits: the names are reported through the worker's progress but
            ' no file is renamed.
            Dim utils As New RenameUtils With {.TreeViewFolderBrowser = d.Form.treeFolders, .TestMode = True, .NumDigits = 2, .StartNumber = 1,
                .Provider = New TreeViewFolderBrowserDataProviderShell32 With {.FileMask = "*.txt", .MaskInclude = True},
                .NumChecked = d.Form.treeFolders.NumChecked, .Worker = New BackgroundWorker With {.WorkerReportsProgress = True}}
            utils.RootFolders.Add(d.Form.treeFolders.GetRootNode(_root).Path)
            Dim reported As New List(Of String)
            AddHandler utils.Worker.ProgressChanged, Sub(sender, e) reported.Add(CType(e.UserState, RenameUtils.RenameProgressArgs).NewName)
            ' Phase 0 gathers the files of the mask under the root folders; phase 1 numbers them,
            ' which is why the list is cleared between the calls.
            utils.DoWork(0)
            reported.Clear()
            utils.DoWork(1)
            ' Only the two .txt files fit the mask; which one is 01 isn't fixed.
            Assert.That(reported, [Is].EquivalentTo({"(01) a.txt", "(02) b.txt"}).Or.EquivalentTo({"(02) a.txt", "(01) b.txt"}))
            Assert.That(FileNames(_root), [Is].EqualTo({"a.txt", "b.txt", "d.tmp"}))

            utils.SourceDir = _root
            utils.Provider.FileMask = "*.tmp"
            ' In TestMode nothing is deleted; without it every *.tmp goes, in the folder and in
            ' "sub".
            utils.DeleteAllInDir()
            Assert.That(FileNames(_root), [Is].EqualTo({"a.txt", "b.txt", "d.tmp"}))
            utils.TestMode = False
            utils.DeleteAllInDir()
            Assert.That(FileNames(_root), [Is].EqualTo({"a.txt", "b.txt"}))
            Assert.That(FileNames(Path.Combine(_root, "sub")), [Is].Empty)

            ' With no root folders and no tree, SourceDir and TargetDir take every file of the mask.
            Make("sub/c.txt")
            ' With no tree and no root folders, SourceDir is read directly; the file made again in
            ' "sub" is numbered before the two beside it.
            Dim plain As New RenameUtils With {.SourceDir = _root, .TargetDir = _root, .NumDigits = 2, .StartNumber = 1,
                .Provider = New TreeViewFolderBrowserDataProviderShell32 With {.FileMask = "*.txt", .MaskInclude = True}}
            plain.DoWork(0)
            Assert.That(plain.FileList.Count, [Is].EqualTo(3))
            plain.DoWork(1)
            Assert.That(FileNames(Path.Combine(_root, "sub")), [Is].EqualTo({"(01) c.txt"}))
            Assert.That(FileNames(_root).Select(Function(n) n.Substring(0, 5)), [Is].EqualTo({"(02) ", "(03) "}))
        End Using
    End Sub

    <Test()> Public Sub CourseList_KeepsTheFirstTitleOfANumberAndBlanksOtherSigns()
        ' Each line is a number, a space and a title; lines without a leading number are skipped.
        File.WriteAllLines(Path.Combine(_root, "courses.txt"), {"12 C#/.NET: Basics", "12 Again", "no number", "7", "0 Zero"})
        Dim courses As New DictValStrings(Path.Combine(_root, "courses.txt"))
        ' The first "12" line wins over "12 Again"; "0 Zero" gives no key.
        Assert.That(courses.Keys, [Is].EquivalentTo({12, 7}))
        ' "/" and ":" each become a space, so ": " turns into two spaces.
        Assert.That(courses(12), [Is].EqualTo("C# .NET  Basics"))
        ' A number with no title takes the number itself as its title.
        Assert.That(courses(7), [Is].EqualTo("7"))
    End Sub
End Class
