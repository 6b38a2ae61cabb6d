' Captures the SynchronizationContext that is current at construction and runs callbacks through
' it with Send, which blocks until the callback finishes. Construct it on the thread that should
' run the callbacks. If that thread has no context, RaisEvent throws a NullReferenceException.
Imports System.Threading
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes

	Public Class Handler : Implements IRAISEVENT
		Private _Invoker As SynchronizationContext
		Private _Delegate As [Delegate]

		Public Sub New()
			_Invoker = SynchronizationContext.Current
		End Sub

		Public Sub New(ByVal vDelegate As SendOrPostCallback)
			_Invoker = SynchronizationContext.Current
			_Delegate = vDelegate
		End Sub

		Public Sub RaisEvent(ByRef e As Object) Implements IRAISEVENT.RaisEvent
			' The parameterless constructor leaves _Delegate as Nothing, so this overload needs
			' the constructor that takes a callback.
			_Invoker.Send(_Delegate, e)
		End Sub

		Public Sub RaisEvent(ByVal vDelegate As SendOrPostCallback, ByRef e As Object) Implements IRAISEVENT.RaisEvent
			_Invoker.Send(vDelegate, e)
		End Sub

		Public ReadOnly Property Invoker() As SynchronizationContext
			Get
				Return Me._Invoker
			End Get
		End Property

		Public ReadOnly Property [Delegate]() As [Delegate]
			Get
				Return Me._Delegate
			End Get
		End Property
	End Class
End Namespace
