''' <summary>
''' Shows the wait cursor on a form from construction until Dispose. Meant for a Using block.
''' </summary>
Class WaitCursor
    Implements IDisposable
    Private disposedValue As Boolean = False        ' To detect redundant calls
    Private _frm As System.Windows.Forms.Form
    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Later calls do nothing, so the cursor is reset only once.
        If Not Me.disposedValue Then
            _frm.Cursor = System.Windows.Forms.Cursors.Default
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region


    Public Sub New(ByVal frm As Form)
        Me._frm = frm
        Me._frm.Cursor = System.Windows.Forms.Cursors.WaitCursor
    End Sub
End Class
