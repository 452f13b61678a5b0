' Stand-in for the password dialog of the outside library Cryptor, with only the members that
' MassiveRename calls.

Public Class frmSimpleFile
    Inherits Form

    Private ReadOnly _txtPassword As New TextBox With {.Location = New Point(12, 32), .Width = 260, .UseSystemPasswordChar = True}

    ''' <summary>Its Encrypt tells the dialog whether it asks for encrypting or decrypting.</summary>
    Public ReadOnly Property EncryptionWorker As New EncryptionWorker

    Public ReadOnly Property Password() As String
        Get
            Return _txtPassword.Text
        End Get
    End Property

    Public Sub New()
        Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(116, 64)}
        Dim cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(197, 64)}
        Controls.AddRange(New Control() {New Label With {.Text = "Password:", .Location = New Point(12, 12), .AutoSize = True}, _txtPassword, ok, cancel})
        AcceptButton = ok
        CancelButton = cancel
        ClientSize = New Size(284, 99)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False
        MinimizeBox = False
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        Text = If(EncryptionWorker.Encrypt, "Encrypt", "Decrypt")
        MyBase.OnLoad(e)
    End Sub
End Class
