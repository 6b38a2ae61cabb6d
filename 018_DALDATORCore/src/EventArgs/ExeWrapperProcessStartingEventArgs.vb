' Packages an IT instance, a command string and an argument string as event data, exposed through
' read-only properties over private fields.
Namespace EventArgs
    ''' <summary>
    ''' T, Command and Argument are set once at construction and cannot be changed by handlers.
    ''' </summary>
    Public Class ExeWrapperProcessStartingEventArgs : Inherits System.EventArgs


        Private _T As INTERFACEs.IT
        Private _Command As String
        Private _Argument As String

        ''' <summary>
        ''' Stores the arguments as given, with no checks, so Nothing or an empty string reaches
        ''' handlers unchanged.
        ''' </summary>
        Sub New(ByVal T As INTERFACEs.IT,
                ByVal command As String, ByVal argument As String)
            _T = T
            _Command = command
            _Argument = argument
        End Sub

        Public ReadOnly Property T As INTERFACEs.IT
            Get
                Return _T
            End Get
        End Property

        Public ReadOnly Property Command As String
            Get
                Return _Command
            End Get
        End Property

        Public ReadOnly Property Argument As String
            Get
                Return _Argument
            End Get
        End Property


    End Class

End Namespace
