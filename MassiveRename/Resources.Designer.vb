Namespace My.Resources

    ''' <summary>
    ''' The strings and images of Resources.resx.
    ''' </summary>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("MassiveRename.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Unlimited() As String
            Get
                Return ResourceManager.GetString("Unlimited")
            End Get
        End Property

        Friend ReadOnly Property LevelsFS() As String
            Get
                Return ResourceManager.GetString("LevelsFS")
            End Get
        End Property

        Friend ReadOnly Property FileMaskTypeNV() As String
            Get
                Return ResourceManager.GetString("FileMaskTypeNV")
            End Get
        End Property

        Friend ReadOnly Property UnzipButtonStart() As String
            Get
                Return ResourceManager.GetString("UnzipButtonStart")
            End Get
        End Property

        Friend ReadOnly Property UnzipButtonCancel() As String
            Get
                Return ResourceManager.GetString("UnzipButtonCancel")
            End Get
        End Property

        Friend ReadOnly Property WorkCanceled() As String
            Get
                Return ResourceManager.GetString("WorkCanceled")
            End Get
        End Property

        Friend ReadOnly Property Tray_93() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Tray_93"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
