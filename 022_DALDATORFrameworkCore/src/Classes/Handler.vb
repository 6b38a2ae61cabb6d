Imports System.Threading
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes

	Public Class Handler : Implements IRAISEVENT
		Private Invoker1 As SynchronizationContext
		Private Delegate1 As [Delegate]

		Public Sub New()
			' Captures the SynchronizationContext of the constructing thread, so create it on the
			' UI thread. Where there is none, Current is Nothing and RaisEvent fails.
			Invoker1 = SynchronizationContext.Current
		End Sub

		Public Sub New(ByVal vDelegate As SendOrPostCallback)
			Invoker1 = SynchronizationContext.Current
			Delegate1 = vDelegate
		End Sub

		Public Sub RaisEvent(ByRef e As Object) Implements IRAISEVENT.RaisEvent
			' Send blocks until the delegate has run on the captured context.
			Invoker1.Send(Delegate1, e)
		End Sub

		Public Sub RaisEvent(ByVal vDelegate As SendOrPostCallback, ByRef e As Object) Implements IRAISEVENT.RaisEvent
			Invoker1.Send(vDelegate, e)
		End Sub

		Public ReadOnly Property Invoker() As SynchronizationContext
			Get
				Return Me.Invoker1
			End Get
		End Property

		Public ReadOnly Property [Delegate]() As [Delegate]
			Get
				Return Me.Delegate1
			End Get
		End Property
	End Class
End Namespace
