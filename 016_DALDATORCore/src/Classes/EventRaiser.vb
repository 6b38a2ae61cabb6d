' Captures the SynchronizationContext current when constructed and uses its Send to run a
' SendOrPostCallback with the event argument on that context, blocking until the callback returns;
' the callback is either stored at construction or given on each call.
Imports DALDATOR.Core.INTERFACEs

Namespace Classes

Public Class EventRaiser : Implements IRAISEVENT

    Private _Invoker As Threading.SynchronizationContext
    Private _Delegate As [Delegate]


    Public Sub New()
        ' No callback is stored here, so events go through the overload that takes one.
        _Invoker = System.Threading.SynchronizationContext.Current
    End Sub

    Public Sub New(ByVal vDelegate As System.Threading.SendOrPostCallback)
        _Invoker = System.Threading.SynchronizationContext.Current
        _Delegate = vDelegate
    End Sub

    Public Sub RaisEvent(ByRef e As Object) Implements IRAISEVENT.RaisEvent
        _Invoker.Send(CType(_Delegate, System.Threading.SendOrPostCallback), e)
    End Sub

    Public Sub RaisEvent(ByVal vDelegate As System.Threading.SendOrPostCallback, ByRef e As Object) Implements IRAISEVENT.RaisEvent
        _Invoker.Send(vDelegate, e)
    End Sub

    Public ReadOnly Property Invoker() As System.Threading.SynchronizationContext
        Get
            Invoker = _Invoker
        End Get
    End Property

    Public ReadOnly Property [Delegate]() As System.Delegate
        Get
            [Delegate] = _Delegate
        End Get
    End Property

End Class


End Namespace
