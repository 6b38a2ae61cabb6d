' Cancelable event data pairing an IT instance with a string ID and an optional ITNotifyData.
' Inheriting CancelEventArgs gives handlers a Cancel flag that the raiser can read after the event
' returns. The two-argument constructor chains to the three-argument one, so all state is set in
' one place.
Imports System.ComponentModel

Namespace EventArgs
    <DebuggerNonUserCode>
    Public Class TFindSolutionEventArgs : Inherits System.ComponentModel.CancelEventArgs


        Private _T As INTERFACEs.IT
        Private _id As String

        Private _notify As INTERFACEs.ITNotifyData

        Sub New(T As INTERFACEs.IT, id As String)
            ' Without singleNotify, Notify is Nothing; handlers must check it before use.
            Me.New(T, id, Nothing)
        End Sub

        ''' <summary>
        ''' No argument is checked; each value is stored as given.
        ''' </summary>
        Sub New(T As INTERFACEs.IT, id As String, singleNotify As INTERFACEs.ITNotifyData)
            _T = T
            _id = id

            _notify = singleNotify

        End Sub

        Public ReadOnly Property T As INTERFACEs.IT
            Get
                Return _T
            End Get
        End Property

        Public ReadOnly Property ID As String
            Get
                Return _id
            End Get
        End Property

        ''' <summary>
        ''' Returns the object passed to the constructor, not a copy.
        ''' </summary>
        Public ReadOnly Property Notify As INTERFACEs.ITNotifyData
            Get
                Return _notify
            End Get
        End Property

    End Class

End Namespace
