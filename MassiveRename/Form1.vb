' Main window of a batch renamer: it browses folders in a checkable tree, scans the checked
' folders in the background, and renames what was found once the user confirms. Start copies the
' form's options into a shared RenameUtils object and runs the worker with argument 0, the scan.
' When the scan completes, the completed handler lists the found items, and on OK it reruns the
' same worker with argument 1, the rename. Encrypt and Decrypt set a flag and a password on
' RenameUtils before the same run starts. Options are read from application settings on load and
' saved on close.
Imports Raccoom.Windows.Forms
Imports System.IO
Imports System.Threading
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Public Class Form1

    Private WithEvents _renUtils As New RenameUtils
    ''' <summary>
    ''' Holds the wait cursor from a run's start to its end; adjustInterface creates and disposes
    ''' it.
    ''' </summary>
    Dim _wc As WaitCursor
    ''' <summary>
    ''' Paths of the tree's top-level nodes, handed to RenameUtils as the root folders of each run.
    ''' </summary>
    Private rootPaths As New Specialized.StringCollection
    ''' <summary>
    ''' Nothing until InitLoadFolders first runs; setMask relies on that to skip early calls.
    ''' </summary>
    Dim provider As TreeViewFolderBrowserDataProviderShell32

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Builds a new tree provider and repopulates the tree from My Computer, so Reload discards the
    ''' old tree and its state.
    ''' </summary>
    Sub InitLoadFolders()

        provider = New TreeViewFolderBrowserDataProviderShell32

        _renUtils.Provider = provider

        provider.EnableContextMenu = True

        provider.ShowFiles = True
        treeFolders.DataSource = provider
        treeFolders.RootFolder = Environment.SpecialFolder.MyComputer
        treeFolders.Populate()
        ' The parent of the System folder is the Windows folder. For example, C:\Windows\System32
        ' gives C:\Windows. That folder and Program Files are disabled in the tree. Where there is
        ' no System folder, as under Mono on Linux, nothing is disabled.
        Dim disabledFolderPath As String = Environment.GetFolderPath(Environment.SpecialFolder.System)
        If disabledFolderPath.Length > 0 Then
            Dim disabledFolder As DirectoryInfo = New DirectoryInfo(disabledFolderPath)
            Dim disabledFolderParentPath As String = disabledFolder.Parent.FullName

            treeFolders.DisabledFolders.Add(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles))
            treeFolders.DisabledFolders.Add(disabledFolderParentPath)
        End If

        ' The roots are read anew at each reload, so no root is walked twice.
        rootPaths.Clear()
        For Each n As TreeNodePath In treeFolders.Nodes
            rootPaths.Add(n.Path)
        Next
        ' The new provider takes the mask and the mask type chosen.
        setMask()
    End Sub
    ''' <summary>
    ''' Restores saved options and builds the tree. Any exception only shows its message, and the
    ''' Start button gets focus in every case.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            _renUtils.TreeViewFolderBrowser = treeFolders

            treeFolders.ContextMenuStripStandard = ContextMenuStripForNodes
            treeFolders.ContextMenuStripHandlers = New EventHandler() {AddressOf Me.ToolStripMenuItemExpandAll_Click, _
                AddressOf Me.ToolStripMenuItemCollapseAll_Click, AddressOf Me.ToolStripMenuItemRefresh_Click}

            txtFileMask.Text = Global.My.Settings.FileMask
            If Global.My.Settings.NumDigits.Length > 0 Then

                ' The digit count is stored as a string setting, so an empty value keeps the
                ' control's default.
                udNumDigits.Value = CInt(Global.My.Settings.NumDigits)
            End If

            ' The tree is built before the combo boxes get their saved indexes. When a restored
            ' index differs, its change handler runs setMask again with the restored mask type.
            InitLoadFolders()
            _renUtils.TestMode = False
            tsPB1.Maximum = 100
            adjustInterface()

            ' Depth choices map display text to a level: Unlimited is 0, then 2 to 10. For
            ' example, index 3 carries the value 4.
            Dim lstVals As New NameValueList
            lstVals.Add(New NameValue(My.Resources.Unlimited, 0))
            '' adds Unlimited
            For i As Integer = 2 To 10
                lstVals.Add(New NameValue(String.Format(My.Resources.LevelsFS, i), i))
            Next
            lstVals.SetDataSourceOf(cbCheckDepth)
            lstVals = New NameValueList(My.Resources.FileMaskTypeNV, False)
            lstVals.SetDataSourceOf(cbFileMaskType)
            cbFileMaskType.SelectedIndex = Global.My.Settings.cbFileMaskType
            cbRenameType.SelectedIndex = CInt(Global.My.Settings.cbRenameType)
            cbCheckDepth.SelectedIndex = Global.My.Settings.cbCheckDepth

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            btnUnzip.Focus()
        End Try
    End Sub

    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Global.My.Settings.FileMask = txtFileMask.Text
        Global.My.Settings.NumDigits = udNumDigits.Value
        Global.My.Settings.cbFileMaskType = cbFileMaskType.SelectedIndex
        Global.My.Settings.cbRenameType = cbRenameType.SelectedIndex
        Global.My.Settings.cbCheckDepth = cbCheckDepth.SelectedIndex

        Global.My.Settings.Save()
    End Sub


    ''' <summary>
    ''' Busy state comes only from the worker, so the button, cursor and progress bar never disagree
    ''' with it.
    ''' </summary>
    ReadOnly Property IsWorking() As Boolean
        Get
            Return bkgWork1.IsBusy
        End Get
    End Property

    Private Sub btnUnzip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnzip.Click

        RunMassiveWork()

    End Sub

    ''' <summary>
    ''' Start and Cancel share one button: a busy worker gets a cancel request, otherwise a scan
    ''' starts. Options are copied only when a run starts, so edits made during a run take effect on
    ''' the next one.
    ''' </summary>
    Private Sub RunMassiveWork()

        If IsWorking Then
            bkgWork1.CancelAsync()
        Else
            _renUtils.RootFolders = rootPaths
            _renUtils.FileMask = txtFileMask.Text
            _renUtils.RenameFolders = chkRenameFolders.Checked
            _renUtils.RenameFolderType = cbRenameType.SelectedIndex
            _renUtils.NumDigits = Convert.ToInt32(udNumDigits.Value)
            _renUtils.StartNumber = udStartNumber.Text
            _renUtils.NumChecked = treeFolders.NumChecked
            ' Argument 0 makes DoWork scan; the rename pass later uses 1.
            bkgWork1.RunWorkerAsync(0)
        End If
        adjustInterface()

    End Sub

    ''' <summary>
    ''' Runs from the completed handler, where the worker is no longer busy, so OK takes the branch
    ''' that starts the rename pass. Declining starts nothing.
    ''' </summary>
    Public Sub DoRenameWork()
        ' asks to proceed with files renaming
        Dim dlg As New DialogItemsFound()
        dlg.stringsArray = _renUtils.FileList.ToArray()
        dlg.NumFolders = _renUtils.NumFolders
        If dlg.ShowDialog() = DialogResult.OK Then
            If IsWorking Then
                bkgWork1.CancelAsync()
            Else
                bkgWork1.RunWorkerAsync(1)
            End If
            adjustInterface()
        End If
    End Sub


    ''' <summary>
    ''' Called after each start, cancel request and completion, so the button text and progress bar
    ''' follow IsBusy.
    ''' </summary>
    Private Sub adjustInterface()
        If IsWorking Then
            _wc = New WaitCursor(Me)
        Else
            If _wc IsNot Nothing Then
                _wc.Dispose()
            End If
        End If

        tsPB1.Visible = IsWorking
        If Not IsWorking Then tsSB1.Text = ""
        btnUnzip.Text = IIf(Not IsWorking, My.Resources.UnzipButtonStart, My.Resources.UnzipButtonCancel)
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. The worker and its event args are stored on RenameUtils before
    ''' DoWork so the work can be driven through this worker.
    ''' </summary>
    Private Sub bkgWork1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bkgWork1.DoWork

        Dim bkgWorker As BackgroundWorker = CType(sender, BackgroundWorker)
        ' Do some time-consuming work on this thread.
        Dim workType As Integer = CInt(e.Argument)
        _renUtils.Worker = bkgWorker
        _renUtils.DweArgs = e
        ' The work type is either 0 (scan) or 1 (rename), as passed by RunMassiveWork and
        ' DoRenameWork.
        _renUtils.DoWork(workType)

    End Sub

    ''' <summary>
    ''' Marshals to the UI thread when needed. The status bar shows the current node's name, and the
    ''' percentage fits the bar's maximum of 100 set on load.
    ''' </summary>
    Private Sub bkgWork1_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bkgWork1.ProgressChanged
        If Me.InvokeRequired Then
            Me.Invoke(New ProgressChangedEventHandler(AddressOf bkgWork1_ProgressChanged), sender, e)
        Else
            Dim objs As RenameUtils.RenameProgressArgs = CType(e.UserState, RenameUtils.RenameProgressArgs)
            tsSB1.Text = objs.Node.Name
            tsPB1.Value = e.ProgressPercentage
            ' Node labels change only during the rename pass and only for nodes shown on screen.
            If _renUtils.CurrWorkType = 1 AndAlso objs.Node.IsVisible Then
                objs.Node.Text = objs.NewName
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears the busy display first, then reports a cancel or error, or moves on: a scan goes to
    ''' the confirmation list, and a rename refreshes the selected node.
    ''' </summary>
    Private Sub bkgWork1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bkgWork1.RunWorkerCompleted
        adjustInterface()

        If e.Cancelled Then
            MessageBox.Show(My.Resources.WorkCanceled, "Message", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf e.Error IsNot Nothing Then
            ' A failed scan does not go on to the list, and a failed rename is not taken for done.
            MessageBox.Show(e.Error.Message, "Message", MessageBoxButtons.OK, MessageBoxIcon.Error)
        ElseIf _renUtils.CurrWorkType = 0 Then ' scan
            DoRenameWork()
        Else ' rename
            RefreshNode(treeFolders.SelectedNode)
        End If

        ' The flags are kept only while the rename pass that the list started runs; a cancelled,
        ' failed, declined or finished run clears them, so the next Start renames.
        If Not IsWorking Then
            _renUtils.Encrypt = False
            _renUtils.Decrypt = False
        End If
    End Sub

    Private Sub chkRenameFolders_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRenameFolders.CheckedChanged
        cbRenameType.Enabled = chkRenameFolders.Checked
    End Sub

    Private Sub chkRecursiveCheck_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRecursiveCheck.CheckedChanged
        ' Cascading checks follow the depth limit, so the depth box is enabled only while
        ' cascading is on.
        treeFolders.CheckboxBehaviorMode = IIf(chkRecursiveCheck.Checked, CheckboxBehaviorMode.CascadeAll, CheckboxBehaviorMode.Standard)
        cbCheckDepth.Enabled = chkRecursiveCheck.Checked
    End Sub

    Private Sub cbCheckDepth_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbCheckDepth.SelectedIndexChanged
        ' The selected item's value is the level, with 0 for Unlimited.
        treeFolders.MaxCheckDepth = CInt(cbCheckDepth.SelectedValue)
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim di As New DirectoryInfo("X:\temp\VS2005ImageLibrary\animations")
        di.MoveTo("X:\temp\VS2005ImageLibrary\animations [00,01]")

    End Sub

    Private Sub txtFileMask_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFileMask.LostFocus
        setMask()
    End Sub
    ''' <summary>
    ''' Index 0 clears the mask. Index 1 applies the text as an include mask, and any higher index
    ''' applies it with MaskInclude False. The selected node is then reloaded so the tree shows the
    ''' new filter.
    ''' </summary>
    Public Sub setMask()
        If provider Is Nothing Then Exit Sub
        provider.FileMask = IIf(cbFileMaskType.SelectedIndex = 0, Nothing, txtFileMask.Text)
        provider.MaskInclude = (cbFileMaskType.SelectedIndex = 1)
        RefreshNode(treeFolders.SelectedNode)
    End Sub
    ''' <summary>
    ''' Rebuilds the tree and root list from scratch.
    ''' </summary>
    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        InitLoadFolders()
    End Sub
    Private Sub ToolStripMenuItemExpandAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripMenuItemExpandAll.Click

        treeFolders.BeginUpdate()
        treeFolders.NodeContextMenu.ExpandAll()
        treeFolders.EndUpdate()
    End Sub

    Private Sub ToolStripMenuItemCollapseAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemCollapseAll.Click
        treeFolders.BeginUpdate()
        treeFolders.NodeContextMenu.Collapse()
        treeFolders.EndUpdate()

    End Sub
    Private Sub ToolStripMenuItemRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemRefresh.Click
        RefreshNode(treeFolders.NodeContextMenu)

    End Sub

    ''' <summary>
    ''' Repopulates the subtree at the node's path and expands the returned node. Without a node, as
    ''' when nothing is selected, it does nothing.
    ''' </summary>
    Public Sub RefreshNode(ByVal node As TreeNodePath)
        If node Is Nothing Then
            Exit Sub
        End If
        Dim newNode As TreeNodePath = treeFolders.Populate(node.Path)
        If newNode IsNot Nothing Then newNode.Expand()

    End Sub

    Private Sub cbFileMaskType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbFileMaskType.SelectedIndexChanged
        ' Only the mask types above 0 use the text, so the box is disabled for index 0.
        txtFileMask.Enabled = cbFileMaskType.SelectedIndex > 0
        setMask()
    End Sub

    ''' <summary>
    ''' Cancelling the password dialog leaves everything unchanged. On OK, the flag and password are
    ''' set before the usual scan-then-rename run, which the completed handler clears when done.
    ''' </summary>
    Private Sub btnEncrypt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEncrypt.Click
        Dim pwd As New Cryptor.frmSimpleFile
        pwd.EncryptionWorker.Encrypt = True
        If pwd.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
        _renUtils.Encrypt = True
        _renUtils.EncDec.Initialise(pwd.Password)
        RunMassiveWork()
    End Sub

    ''' <summary>
    ''' Works like Encrypt but sets the Decrypt flag, taking the password from a plain prompt.
    ''' </summary>
    Private Sub btnDecrypt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDecrypt.Click
        Dim pwd As New FormAskPassword
        If pwd.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub

        _renUtils.Decrypt = True
        _renUtils.EncDec.Initialise(pwd.Password)


        RunMassiveWork()


    End Sub

    ''' <summary>
    ''' Opens the project page with the system's default handler.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            Process.Start("http://project-home.example/")
        Catch ex As System.ComponentModel.Win32Exception
            ' Mono on Linux opens no address by itself: the desktop's opener takes it.
            Process.Start("xdg-open", "http://project-home.example/")
        End Try
    End Sub
End Class
