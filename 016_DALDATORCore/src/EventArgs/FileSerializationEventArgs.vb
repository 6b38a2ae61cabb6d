' Passes a formatter, a stream and a file name to a handler that does the serialization itself.
' The handler reports an error by setting Failed, which starts as False.
Imports DALDATOR.Core.Classes

Namespace EventArgs
<System.Diagnostics.DebuggerNonUserCode()> _
Public Class FileSerializationEventArgs
    Inherits System.EventArgs

    Friend _formatter As System.Runtime.Serialization.IFormatter
    Friend _serializationStream As System.IO.Stream
    Friend _fullFileName As String
    Friend _failed As Boolean

    Public Sub New(ByVal formatter As System.Runtime.Serialization.IFormatter, ByVal serializationStream As System.IO.Stream, ByVal fullFileName As String)
        _formatter = formatter
        _serializationStream = serializationStream
        _fullFileName = fullFileName
    End Sub

    Public ReadOnly Property Formatter() As System.Runtime.Serialization.IFormatter
        Get
            Return _formatter
        End Get
    End Property
    Public ReadOnly Property SerializationStream() As System.IO.Stream
        Get
            Return _serializationStream
        End Get
    End Property
    ''' <summary>
    ''' Failed is the only member meant for handlers to write. The raiser reads it after the event
    ''' to learn whether the handler's work failed.
    ''' </summary>
    Public Property Failed() As Boolean
        Get
            Return _failed
        End Get
        Set(ByVal value As Boolean)
            _failed = value
        End Set
    End Property
    Public ReadOnly Property FileName() As String
        Get
            Return _fullFileName
        End Get
    End Property
End Class
End Namespace
