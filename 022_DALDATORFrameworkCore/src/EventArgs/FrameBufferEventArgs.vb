Imports DALDATOR.Framework.Core.INTERFACEs
Namespace EventArgs
    ''' <summary>
    ''' Provides data for the FrameBuffer event from the camera.
    ''' </summary>
    <Diagnostics.DebuggerNonUserCode()> _
    Public Class FrameBufferEventArgs
        Inherits System.EventArgs
        Private _vIndex As Integer
        Private _vFrameBuffer As IFrameBuffer
        ''' <summary>
        ''' Creates a new instance of the FrameBufferEventArgs class.
        ''' </summary>
        ''' <param name="vFrameBufferImpl">Specifies the FrameBuffer object from which the FrameBuffer event was raised.</param>
        Public Sub New(ByVal vFrameBufferImpl As IFrameBuffer)
            _vFrameBuffer = vFrameBufferImpl
            ' Index is copied here, so it keeps the value it had when the event was raised even if
            ' the buffer's index changes later. A Nothing buffer throws here, at construction.
            _vIndex = vFrameBufferImpl.Index
        End Sub
        ''' <summary>
        '''Gets the Index of the specified FrameBuffer. 
        ''' </summary>
        Public ReadOnly Property Index() As Integer
            Get
                Return _vIndex
            End Get
        End Property
        ''' <summary>
        '''Gets the specified FrameBuffer object.
        ''' </summary>
        Public ReadOnly Property FrameBuffer() As IFrameBuffer
            Get
                Return _vFrameBuffer
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Holds the grabber that starts live video. It is stored as given and not checked.
    ''' </summary>
    Public Class LiveVideoBeginEventArgs
        Inherits System.EventArgs
        Private _vIGrabber As IGrabber


        Public Sub New(ByVal vIGrabber As IGrabber)
            _vIGrabber = vIGrabber
        End Sub
        Public ReadOnly Property IGrabber As IGrabber
            Get
                Return _vIGrabber
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Inherits the begin args, so a handler typed for LiveVideoBeginEventArgs also accepts these.
    ''' Check the runtime type to tell begin from end.
    ''' </summary>
    Public Class LiveVideoEndEventArgs
        Inherits LiveVideoBeginEventArgs

        Public Sub New(ByVal vIGrabber As IGrabber)
            MyBase.New(vIGrabber)
        End Sub

    End Class
End Namespace
