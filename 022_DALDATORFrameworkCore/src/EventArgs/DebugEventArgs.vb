' Carries one debug message to handlers: its text, a line value kept as a String rather than a
' number, and a DebugMsgType that classifies it.
Imports DALDATOR.Framework.Core.Obsolete.INTERFACEs
Imports DALDATOR.Framework.Core.Enums
Imports System.Windows.Forms
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace EventArgs
    Public Class DebugEventArgs
        Inherits System.EventArgs

        Private _vMessage As String
        Private _vLine As String
        Private _vMessageType As DebugMsgType

        ''' <summary>
        ''' All three values are stored as given with no checks, and no member changes them
        ''' afterwards, so each instance is a fixed record of one message.
        ''' </summary>
        Public Sub New(ByVal vMessage As String, ByVal vLine As String, ByVal vDebugMsgType As DebugMsgType)
            _vMessage = vMessage
            _vLine = vLine
            _vMessageType = vDebugMsgType
        End Sub

        Public ReadOnly Property Message As String
            Get
                Return _vMessage
            End Get
        End Property
        Public ReadOnly Property Line As String
            Get
                Return _vLine
            End Get
        End Property

        Public ReadOnly Property MessageType As DebugMsgType
            Get
                Return _vMessageType
            End Get
        End Property
    End Class
End Namespace
