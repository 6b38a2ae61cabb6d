' Tears down the manager by disposing each owned part that implements IDisposable and then
' dropping the reference, so disposing the manager also disposes its FileData, which in turn
' releases its link back here.
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes
	Partial Public Class FileManagerData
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
					If TypeOf _openDialogData Is IDisposable Then CType(_openDialogData, IDisposable).Dispose()
					_openDialogData = Nothing
					If TypeOf _saveDialogData Is IDisposable Then CType(_saveDialogData, IDisposable).Dispose()
					_saveDialogData = Nothing
					If TypeOf _lastUsedFilesData Is IDisposable Then CType(_lastUsedFilesData, IDisposable).Dispose()
					_lastUsedFilesData = Nothing
					If TypeOf _fileData Is IDisposable Then CType(_fileData, IDisposable).Dispose()
					_fileData = Nothing
				End If

			End If
			' Marked disposed even when disposing is False; the parts are released only on the
			' first call with disposing True.
			_IsDisposed = True
		End Sub

		Public Sub Dispose() Implements IDisposableEx.Dispose
			Dispose(True)
			GC.SuppressFinalize(Me)
		End Sub

	End Class
End Namespace
