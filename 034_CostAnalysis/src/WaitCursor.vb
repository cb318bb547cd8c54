''' <summary>
''' Shows the wait cursor from construction until Dispose, which restores the cursor current at
''' construction once; a Using block restores it even when an exception escapes.
''' </summary>
Public NotInheritable Class WaitCursor
    Implements IDisposable
    Private m_cursor As Cursor
    Public Sub New()
        m_cursor = Cursor.Current
        Cursor.Current = Cursors.WaitCursor
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
    Private Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If m_cursor IsNot Nothing Then
                Cursor.Current = m_cursor
                m_cursor = Nothing
            End If
        End If
    End Sub
End Class
