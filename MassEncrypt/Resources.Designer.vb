Namespace My.Resources

    ''' <summary>
    ''' The strings of Resources.resx.
    ''' </summary>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("MassEncrypt.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property RenameFilesFS() As String
            Get
                Return ResourceManager.GetString("RenameFilesFS")
            End Get
        End Property
    End Module
End Namespace
