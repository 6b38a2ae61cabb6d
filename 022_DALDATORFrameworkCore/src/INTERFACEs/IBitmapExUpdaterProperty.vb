' Read-only counterparts of the updater's frame rate and thread priority, plus a running flag and
' a byte array.
Namespace INTERFACEs
    Public Interface IBitmapExUpdaterProperty

#Region "Properties"

        ReadOnly Property FPS() As Integer
        ReadOnly Property ThreadPriority() As System.Threading.ThreadPriority
        ReadOnly Property IsRunning() As Boolean
        ReadOnly Property ByteArray() As Byte()

#End Region

    End Interface
End Namespace
