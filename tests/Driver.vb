''' <summary>
''' Drives Form1 as a user would: it opens the window, answers the dialogs that the window opens
''' and pumps its messages until a run is over.
''' </summary>
Friend Class Driver
    Implements IDisposable

    Public ReadOnly Form As Form1
    ''' <summary>The text of each message box that showed; it is closed at once.</summary>
    Public ReadOnly Messages As New List(Of String)
    ''' <summary>The label and list of the last DialogItemsFound.</summary>
    Public ItemsLabel As String
    Public ItemsFound As String()
    Public AnswerItems As DialogResult = DialogResult.OK
    ''' <summary>What is typed into a password dialog; Nothing cancels it.</summary>
    Public Password As String
    Public PasswordsAsked As Integer
    Private ReadOnly _timer As New Timer With {.Interval = 20}

    ''' <summary>Opens Form1, by default on the settings' defaults.</summary>
    Public Sub New(Optional ByVal resetSettings As Boolean = True)
        If resetSettings Then Global.My.MySettings.Default.Reset()
        Form = New Form1()
        AddHandler _timer.Tick, AddressOf Answer
        _timer.Start()
        Form.Show()
        Pump(Function() Form.Visible)
    End Sub

    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f Is Form OrElse Not f.Visible Then Continue For
            Dim items As DialogItemsFound = TryCast(f, DialogItemsFound)
            Dim password As Cryptor.frmSimpleFile = TryCast(f, Cryptor.frmSimpleFile)
            If items IsNot Nothing Then
                ItemsLabel = items.Label1.Text
                ItemsFound = items.stringsArray
                If AnswerItems = DialogResult.OK Then items.OK_Button.PerformClick() Else items.Cancel_Button.PerformClick()
            ElseIf password IsNot Nothing Then
                PasswordsAsked += 1
                If Me.Password Is Nothing Then
                    CType(password.CancelButton, Button).PerformClick()
                Else
                    password.Controls.OfType(Of TextBox)().First().Text = Me.Password
                    CType(password.AcceptButton, Button).PerformClick()
                End If
            Else
                ' Mono's message box keeps its text in this field.
                Dim text As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                Messages.Add(If(text Is Nothing, f.Text, CStr(text.GetValue(f))))
                f.Close()
            End If
        Next
    End Sub

    Public Shared Sub Pump(ByVal done As Func(Of Boolean))
        Dim deadline As Date = Date.Now.AddSeconds(60)
        Do Until done()
            If Date.Now > deadline Then Assert.Fail("The window did not get there in time.")
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>Clicks a button that scans, and waits until the list was answered and the run is over.</summary>
    Public Sub Run(ByVal button As Button)
        ItemsLabel = Nothing
        button.PerformClick()
        Pump(Function() ItemsLabel IsNot Nothing AndAlso Not Form.IsWorking)
    End Sub

    ''' <summary>Expands the tree down to a folder and gives its node.</summary>
    Public Function NodeAt(ByVal folder As String) As TreeNodePath
        Dim node As TreeNodePath = Form.treeFolders.GetRootNode(folder)
        For Each name As String In folder.Substring(node.Path.Length).Split(New Char() {"/"c}, StringSplitOptions.RemoveEmptyEntries)
            node.Expand()
            node = node.GetChildNode(name, False)
        Next
        node.Expand()
        Return node
    End Function

    Public Shared Function ChildTexts(ByVal node As TreeNode) As String()
        Return node.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _timer.Dispose()
        Form.Close()
        Form.Dispose()
    End Sub
End Class
