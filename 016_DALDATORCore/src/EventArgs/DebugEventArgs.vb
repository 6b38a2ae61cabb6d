' Carries one written debug line to the _EWritten handlers in Debug. Message holds the caller's
' text, including the time for warnings and errors. Line holds the full console line with its
' symbol and, for errors, the sender path, and MessageType holds the severity. All three are set
' only by the constructor.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Enums.DebugMsgType


Namespace EventArgs

    ''' <summary>
    ''' provides the EvArgs for ...Argument
    ''' </summary>
    Public Class DebugEventArgs
        Inherits System.EventArgs


        Private _vMessage As String
        Public ReadOnly Property Message() As String
            Get
                Return Me._vMessage
            End Get
        End Property

        Private _vLine As String
        Public ReadOnly Property Line() As String
            Get
                Return Me._vLine
            End Get
        End Property


        Private _vMessageType As DebugMsgType
        Public ReadOnly Property MessageType() As DebugMsgType
            Get
                Return Me._vMessageType
            End Get
        End Property


        Public Sub New(vMessage As String, vLine As String, vDebugMsgType As DebugMsgType)
            Me._vMessage = vMessage
            Me._vLine = vLine

            Me._vMessageType = vDebugMsgType
        End Sub


    End Class

End Namespace
