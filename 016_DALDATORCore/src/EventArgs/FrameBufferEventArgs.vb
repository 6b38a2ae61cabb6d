' Hands a frame buffer and its index to event handlers.
Namespace EventArgs
<DebuggerNonUserCode()> _
Public Class FrameBufferEventArgs
    Inherits System.EventArgs
    Private _vIndex As Integer
    Private _vFrameBuffer As INTERFACEs.IFrameBuffer

    Public Sub New(vFrameBufferImpl As DALDATOR.Core.INTERFACEs.IFrameBuffer)
        _vFrameBuffer = vFrameBufferImpl
        ' The index is copied once here, so Index keeps this value even if the buffer's own index
        ' changes later.
        _vIndex = vFrameBufferImpl.Index
    End Sub

    Public ReadOnly Property Index As Integer
        Get
            Return _vIndex
        End Get
    End Property

    Public ReadOnly Property FrameBuffer As INTERFACEs.IFrameBuffer
        Get
            Return _vFrameBuffer
        End Get
    End Property

End Class
End Namespace
