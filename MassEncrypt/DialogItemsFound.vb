''' <summary>
''' Dialog that lists the given strings and shows a summary label. The caller must set stringsArray
''' and NumFolders before the form loads; the OK and Cancel buttons close it with the matching
''' DialogResult.
''' </summary>
Public Class DialogItemsFound
    Public stringsArray As String()
    Public NumFolders As Integer
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DialogItemsFound_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' stringsArray must be non-null here; its length fills placeholder {0} and NumFolders
        ' fills {1} of the resource format string.
        Label1.Text = String.Format(My.Resources.Resources.RenameFilesFS, stringsArray.Length, NumFolders)
        ListBox1.DataSource = stringsArray
    End Sub

End Class
