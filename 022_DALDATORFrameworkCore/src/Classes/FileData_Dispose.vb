' Disposing FileData only breaks its link back to the owning FileManagerData and marks the
' instance disposed; a second call changes nothing further.
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes
	Partial Public Class FileData
		Implements IDisposableEx

		Private _IsDisposed As Boolean

		Public ReadOnly Property IsDisposed() As Boolean Implements IDisposableEx.IsDisposed
			<System.Diagnostics.DebuggerNonUserCode()> _
			Get
				Return _IsDisposed
			End Get
		End Property

		Protected Overridable Sub Dispose(ByVal disposing As Boolean)
			If _IsDisposed <> True Then
				If disposing Then
					_fileManagerData = Nothing
				End If

			End If
			' Set even when disposing is False.
			_IsDisposed = True
		End Sub

		Public Sub Dispose() Implements IDisposableEx.Dispose
			Dispose(True)
			GC.SuppressFinalize(Me)
		End Sub


	End Class
End Namespace
