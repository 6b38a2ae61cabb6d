Imports DALDATOR.Framework.Core.Classes
Namespace EventArgs
    ''' <summary>
    ''' Provides data for the ThermoBuffer event.
    ''' </summary>
    <Diagnostics.DebuggerNonUserCode()> _
    Public Class ThermoBufferEventArgs
        Inherits System.EventArgs


        Private _vIndex As Integer
        Private _vThermoBuffer As ThermoBuffer

        ''' <summary>
        ''' Creates a new instance of the ThermoBufferEventArgs class.
        ''' </summary>
        ''' <param name="vThermoBuffer">Specifies the ThermoBuffer object from which the ThermoBuffer event was raised.</param>
        Public Sub New(ByVal vThermoBuffer As ThermoBuffer)
            _vThermoBuffer = vThermoBuffer

        End Sub
        ''' <summary>
        '''Gets the Index of the specified ThermoBuffer. 
        ''' </summary>
        Public ReadOnly Property Index() As Integer
            Get
                ' Read through the buffer's FrameBuffer on each access, unlike
                ' FrameBufferEventArgs, which copies Index at construction. Both the ThermoBuffer
                ' and its FrameBuffer must be non-null when this is read.
                Return _vThermoBuffer.FrameBuffer.Index
            End Get
        End Property

        ''' <summary>
        '''Gets the specified ThermoBuffer object.
        ''' </summary>
        Public ReadOnly Property ThermoBuffer() As ThermoBuffer
            Get
                Return _vThermoBuffer
            End Get
        End Property

    End Class
End Namespace
