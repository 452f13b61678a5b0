''' <summary>
''' Asks for the password that decrypts the checked files: the same dialog as the one the encrypt
''' button shows.
''' </summary>
Public Class FormAskPassword
    Inherits Cryptor.frmSimpleFile
End Class
