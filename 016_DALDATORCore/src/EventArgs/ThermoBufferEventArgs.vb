' Passes a thermo buffer to event handlers. Index is read through the buffer's frame buffer on
' every access, so it follows later changes.
Namespace EventArgs
<DebuggerNonUserCode()> _
Public Class ThermoBufferEventArgs
    Inherits System.EventArgs

    Private _vIndex As Integer
    Private _vThermoBuffer As Classes.ThermoBuffer

    Public Sub New(vThermoBuffer As Classes.ThermoBuffer)
        _vThermoBuffer = vThermoBuffer
    End Sub

    Public ReadOnly Property Index As Integer
        Get
            Return _vThermoBuffer.FrameBuffer.Index
        End Get
    End Property

    Public ReadOnly Property ThermoBuffer As Classes.ThermoBuffer
        Get
            Return _vThermoBuffer
        End Get
    End Property

End Class
End Namespace
