Imports DALDATOR.Core.INTERFACEs

Namespace Classes

Public Class EventRaiser : Implements IRAISEVENT

    Private Invoker1 As Threading.SynchronizationContext
    Private Delegate1 As [Delegate]


    ''' <summary>
    ''' Without a callback, only the overload that takes one has something to run.
    ''' </summary>
    Public Sub New()
        ' Build on the UI thread so Current holds that thread's context.
        Invoker1 = System.Threading.SynchronizationContext.Current
    End Sub

    Public Sub New(ByVal vDelegate As System.Threading.SendOrPostCallback)
        Invoker1 = System.Threading.SynchronizationContext.Current
        Delegate1 = vDelegate
    End Sub

    Public Sub RaisEvent(ByRef e As Object) Implements IRAISEVENT.RaisEvent
        ' Send blocks the caller until the callback has run on the captured context's thread.
        Invoker1.Send(CType(Delegate1, System.Threading.SendOrPostCallback), e)
    End Sub

    Public Sub RaisEvent(ByVal vDelegate As System.Threading.SendOrPostCallback, ByRef e As Object) Implements IRAISEVENT.RaisEvent
        Invoker1.Send(vDelegate, e)
    End Sub

    Public ReadOnly Property Invoker() As System.Threading.SynchronizationContext
        Get
            Invoker = Invoker1
        End Get
    End Property

    Public ReadOnly Property [Delegate]() As System.Delegate
        Get
            [Delegate] = Delegate1
        End Get
    End Property

End Class


End Namespace
