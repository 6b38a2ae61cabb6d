' Implements the dispose pattern for TabpageData by dropping references and resetting the stored
' values; Dispose() does the work and then suppresses finalization.
Namespace Classes
	Partial Public Class TabpageData
		Implements INTERFACEs.IDisposableEx

		Private _IsDisposed As Boolean

		Public ReadOnly Property IsDisposed() As Boolean Implements INTERFACEs.IDisposableEx.IsDisposed
			<System.Diagnostics.DebuggerNonUserCode()> _
			Get
				Return _IsDisposed
			End Get
		End Property

		Protected Overridable Sub Dispose(ByVal disposing As Boolean)
			' Only references are dropped; the Bitmap and Control are not disposed here, so
			' whoever created them still owns them.
			If _IsDisposed <> True Then
				If disposing Then
					_closeBtnVisible = False
					_control = Nothing
					_image = Nothing
					_parent = Nothing
					_text = Nothing
					_textEndColor = Nothing
					_textStartColor = Nothing
					_toolTipText = Nothing
				End If
			End If
			_IsDisposed = True
		End Sub

		Public Sub Dispose() Implements INTERFACEs.IDisposableEx.Dispose
			Dispose(True)
			GC.SuppressFinalize(Me)
		End Sub

	End Class
End Namespace
