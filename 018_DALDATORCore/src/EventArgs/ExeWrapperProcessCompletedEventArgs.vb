' Event data for a finished run of a wrapped program. It keeps the command and argument of the
' starting event and adds the process response.
Namespace EventArgs
    Public Class ExeWrapperProcessCompletedEventArgs : Inherits ExeWrapperProcessStartingEventArgs


        Private _Response As Structures.ExeResponse
        Private _RefreshRequired As Boolean

        Sub New(ByVal T As INTERFACEs.IT,
                ByVal command As String, ByVal argument As String,
                ByVal response As Structures.ExeResponse)
            MyBase.New(T, command, argument)
            _Response = response
        End Sub

        Public ReadOnly Property Response As Structures.ExeResponse
            Get
                Return _Response
            End Get
        End Property

        ''' <summary>
        ''' Starts False and changes only when a handler assigns it.
        ''' </summary>
        Public Property RefreshRequired As Boolean
            Get
                Return _RefreshRequired
            End Get
            Set(value As Boolean)
                _RefreshRequired = value
            End Set
        End Property

    End Class

End Namespace
