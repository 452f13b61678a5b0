Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.btnUnzip = New System.Windows.Forms.Button
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.tsSB1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.tsPB1 = New System.Windows.Forms.ToolStripProgressBar
        Me.bkgWork1 = New System.ComponentModel.BackgroundWorker
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.cbRenameType = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.udStartNumber = New System.Windows.Forms.NumericUpDown
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtFileMask = New System.Windows.Forms.TextBox
        Me.chkRecursiveCheck = New System.Windows.Forms.CheckBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.cbCheckDepth = New System.Windows.Forms.ComboBox
        Me.btnStart = New System.Windows.Forms.Button
        Me.ContextMenuStripForNodes = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItemExpandAll = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemCollapseAll = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemRefresh = New System.Windows.Forms.ToolStripMenuItem
        Me.treeFolders = New Raccoom.Windows.Forms.TreeViewFolderBrowser
        Me.Label1 = New System.Windows.Forms.Label
        Me.cbFileMaskType = New System.Windows.Forms.ComboBox
        Me.udNumDigits = New System.Windows.Forms.NumericUpDown
        Me.btnEncrypt = New System.Windows.Forms.Button
        Me.btnDecrypt = New System.Windows.Forms.Button
        Me.chkRenameFolders = New System.Windows.Forms.CheckBox
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.StatusStrip1.SuspendLayout()
        CType(Me.udStartNumber, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStripForNodes.SuspendLayout()
        CType(Me.udNumDigits, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnUnzip
        '
        resources.ApplyResources(Me.btnUnzip, "btnUnzip")
        Me.btnUnzip.Name = "btnUnzip"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsSB1, Me.tsPB1})
        resources.ApplyResources(Me.StatusStrip1, "StatusStrip1")
        Me.StatusStrip1.Name = "StatusStrip1"
        '
        'tsSB1
        '
        Me.tsSB1.Name = "tsSB1"
        resources.ApplyResources(Me.tsSB1, "tsSB1")
        Me.tsSB1.Spring = True
        '
        'tsPB1
        '
        Me.tsPB1.Name = "tsPB1"
        resources.ApplyResources(Me.tsPB1, "tsPB1")
        Me.tsPB1.Step = 1
        '
        'bkgWork1
        '
        Me.bkgWork1.WorkerReportsProgress = True
        Me.bkgWork1.WorkerSupportsCancellation = True
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'cbRenameType
        '
        Me.cbRenameType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbRenameType.FormattingEnabled = True
        Me.cbRenameType.Items.AddRange(New Object() {resources.GetString("cbRenameType.Items"), resources.GetString("cbRenameType.Items1")})
        resources.ApplyResources(Me.cbRenameType, "cbRenameType")
        Me.cbRenameType.Name = "cbRenameType"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'udStartNumber
        '
        resources.ApplyResources(Me.udStartNumber, "udStartNumber")
        Me.udStartNumber.Maximum = New Decimal(New Integer() {-1530494976, 232830, 0, 0})
        Me.udStartNumber.Name = "udStartNumber"
        '
        'txtFileMask
        '
        Me.txtFileMask.DataBindings.Add(New System.Windows.Forms.Binding("Text", Global.My.MySettings.Default, "txtFileMask", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        resources.ApplyResources(Me.txtFileMask, "txtFileMask")
        Me.txtFileMask.Name = "txtFileMask"
        Me.txtFileMask.Text = Global.My.MySettings.Default.txtFileMask
        Me.ToolTip1.SetToolTip(Me.txtFileMask, resources.GetString("txtFileMask.ToolTip"))
        '
        'chkRecursiveCheck
        '
        resources.ApplyResources(Me.chkRecursiveCheck, "chkRecursiveCheck")
        Me.chkRecursiveCheck.Checked = Global.My.MySettings.Default.chkRecursiveCheck
        Me.chkRecursiveCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRecursiveCheck.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Global.My.MySettings.Default, "chkRecursiveCheck", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.chkRecursiveCheck.Name = "chkRecursiveCheck"
        Me.chkRecursiveCheck.UseVisualStyleBackColor = True
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'cbCheckDepth
        '
        Me.cbCheckDepth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCheckDepth.FormattingEnabled = True
        resources.ApplyResources(Me.cbCheckDepth, "cbCheckDepth")
        Me.cbCheckDepth.Name = "cbCheckDepth"
        '
        'btnStart
        '
        resources.ApplyResources(Me.btnStart, "btnStart")
        Me.btnStart.Name = "btnStart"
        Me.btnStart.UseVisualStyleBackColor = True
        '
        'ContextMenuStripForNodes
        '
        Me.ContextMenuStripForNodes.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemExpandAll, Me.ToolStripMenuItemCollapseAll, Me.ToolStripMenuItemRefresh})
        Me.ContextMenuStripForNodes.Name = "ContextMenuStrip1"
        resources.ApplyResources(Me.ContextMenuStripForNodes, "ContextMenuStripForNodes")
        '
        'ToolStripMenuItemExpandAll
        '
        resources.ApplyResources(Me.ToolStripMenuItemExpandAll, "ToolStripMenuItemExpandAll")
        Me.ToolStripMenuItemExpandAll.Name = "ToolStripMenuItemExpandAll"
        '
        'ToolStripMenuItemCollapseAll
        '
        resources.ApplyResources(Me.ToolStripMenuItemCollapseAll, "ToolStripMenuItemCollapseAll")
        Me.ToolStripMenuItemCollapseAll.Name = "ToolStripMenuItemCollapseAll"
        '
        'ToolStripMenuItemRefresh
        '
        Me.ToolStripMenuItemRefresh.Image = My.Resources.Resources.Tray_93
        Me.ToolStripMenuItemRefresh.Name = "ToolStripMenuItemRefresh"
        resources.ApplyResources(Me.ToolStripMenuItemRefresh, "ToolStripMenuItemRefresh")
        '
        'treeFolders
        '
        resources.ApplyResources(Me.treeFolders, "treeFolders")
        Me.treeFolders.ContextMenuStripHandlers = Nothing
        Me.treeFolders.ContextMenuStripStandard = Nothing
        Me.treeFolders.DataSource = Nothing
        Me.treeFolders.DrawMode = System.Windows.Forms.TreeViewDrawMode.OwnerDrawText
        Me.treeFolders.DriveTypes = CType(110, Raccoom.Windows.Forms.DriveTypes)
        Me.treeFolders.HideSelection = False
        Me.treeFolders.MaxCheckDepth = 0
        Me.treeFolders.Name = "TreeView1"
        Me.treeFolders.SelectedDirectories = CType(resources.GetObject("treeFolders.SelectedDirectories"), System.Collections.Specialized.StringCollection)
        Me.treeFolders.SelectedFolderPath = Nothing
        Me.treeFolders.StartCheckDepth = 0
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'cbFileMaskType
        '
        Me.cbFileMaskType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFileMaskType.FormattingEnabled = True
        resources.ApplyResources(Me.cbFileMaskType, "cbFileMaskType")
        Me.cbFileMaskType.Name = "cbFileMaskType"
        '
        'udNumDigits
        '
        resources.ApplyResources(Me.udNumDigits, "udNumDigits")
        Me.udNumDigits.Maximum = New Decimal(New Integer() {1000000000, 0, 0, 0})
        Me.udNumDigits.Name = "udNumDigits"
        Me.udNumDigits.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'btnEncrypt
        '
        resources.ApplyResources(Me.btnEncrypt, "btnEncrypt")
        Me.btnEncrypt.Name = "btnEncrypt"
        Me.btnEncrypt.UseVisualStyleBackColor = True
        '
        'btnDecrypt
        '
        resources.ApplyResources(Me.btnDecrypt, "btnDecrypt")
        Me.btnDecrypt.Name = "btnDecrypt"
        Me.btnDecrypt.UseVisualStyleBackColor = True
        '
        'chkRenameFolders
        '
        resources.ApplyResources(Me.chkRenameFolders, "chkRenameFolders")
        Me.chkRenameFolders.Checked = Global.My.MySettings.Default.chkRenameFolders
        Me.chkRenameFolders.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Global.My.MySettings.Default, "chkRenameFolders", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.chkRenameFolders.Name = "chkRenameFolders"
        Me.chkRenameFolders.UseVisualStyleBackColor = True
        '
        'LinkLabel1
        '
        resources.ApplyResources(Me.LinkLabel1, "LinkLabel1")
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.TabStop = True
        '
        'Form1
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.udNumDigits)
        Me.Controls.Add(Me.cbFileMaskType)
        Me.Controls.Add(Me.treeFolders)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.btnDecrypt)
        Me.Controls.Add(Me.btnStart)
        Me.Controls.Add(Me.btnEncrypt)
        Me.Controls.Add(Me.cbCheckDepth)
        Me.Controls.Add(Me.chkRecursiveCheck)
        Me.Controls.Add(Me.udStartNumber)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.cbRenameType)
        Me.Controls.Add(Me.btnUnzip)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.chkRenameFolders)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtFileMask)
        Me.Controls.Add(Me.Label4)
        Me.Name = "Form1"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.udStartNumber, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStripForNodes.ResumeLayout(False)
        CType(Me.udNumDigits, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnUnzip As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents tsPB1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents tsSB1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents bkgWork1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents txtFileMask As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cbRenameType As System.Windows.Forms.ComboBox
    Friend WithEvents chkRenameFolders As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents udStartNumber As System.Windows.Forms.NumericUpDown
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents treeFolders As Raccoom.Windows.Forms.TreeViewFolderBrowser
    Friend WithEvents chkRecursiveCheck As System.Windows.Forms.CheckBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cbCheckDepth As System.Windows.Forms.ComboBox
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStripForNodes As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItemExpandAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemCollapseAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ToolStripMenuItemRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents udNumDigits As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnEncrypt As System.Windows.Forms.Button
    Friend WithEvents btnDecrypt As System.Windows.Forms.Button
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents cbFileMaskType As System.Windows.Forms.ComboBox

End Class
