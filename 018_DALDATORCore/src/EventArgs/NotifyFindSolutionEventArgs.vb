' Event data passed while a solution for a device problem is sought. It carries the device and
' lets handlers mark the message as handled, cancel the search, or switch off the device manager
' refresh.
Imports System.ComponentModel

Namespace EventArgs
    ''' <summary>
    ''' The debugger steps over this class's code.
    ''' </summary>
    <DebuggerNonUserCode>
    Public Class NotifyFindSolutionEventArgs : Inherits System.EventArgs


        Private _T As INTERFACEs.IT
        'dann kann es gehandhabt werden
        Private _messageHandled As Boolean
        'solotion wurde abgebrochen -> so; dass GetSolution.ShowDialog() returned false ist
        Private _cancelDeviceManagerFindSolution As Boolean
        Private _refreshDeviceManagerRequired As Boolean

        Sub New(ByVal T As INTERFACEs.IT)
            Me.New(T, False)
        End Sub

        ''' <summary>
        ''' Defaults: cancellation off and refresh required True. Only a handler's assignment
        ''' changes them.
        ''' </summary>
        Sub New(ByVal T As INTERFACEs.IT, ByVal messageHandled As Boolean)
            _T = T
            _messageHandled = messageHandled
            _cancelDeviceManagerFindSolution = False
            _refreshDeviceManagerRequired = True
        End Sub

        Public ReadOnly Property T As INTERFACEs.IT
            Get
                Return _T
            End Get
        End Property

        ''' <summary>
        ''' The value is stored as Boolean but exposed as Integer. True reads as -1 and False as 0,
        ''' and assigning any nonzero value, such as 1 or -1, stores True.
        ''' </summary>
        Public Property MessageHandled As Integer
            Get
                Return CInt(_messageHandled)
            End Get
            Set(value As Integer)
                _messageHandled = CBool(value)
            End Set
        End Property

        Public Property CancelDeviceManagerFindSolution As Boolean
            Get
                Return _cancelDeviceManagerFindSolution
            End Get
            Set(value As Boolean)
                _cancelDeviceManagerFindSolution = value
            End Set
        End Property


        Public Property RefreshDeviceManagerRequired As Boolean
            Get
                Return _refreshDeviceManagerRequired
            End Get
            Set(value As Boolean)
                _refreshDeviceManagerRequired = value
            End Set
        End Property

    End Class

End Namespace
