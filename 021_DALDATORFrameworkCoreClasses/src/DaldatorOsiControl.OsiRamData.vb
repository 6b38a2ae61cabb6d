' Creates and releases the private settings OsiChannel kept in _settingsChannel. Creation must
' come before any use, and release may safely be repeated.
Option Explicit On
Option Strict On
Option Compare Binary

Imports System.Runtime.CompilerServices
Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Structures

Namespace DALDATOR.Framework.Core.Classes
Partial Public Class DaldatorOsiControl

#Region " CTR "

	''' <summary>
	''' Overwrites any existing channel without disposing it, so disposeSettingChannel should run
	''' before a second creation.
	''' </summary>
	Private Sub ctrSettingChannel()
		' Released by disposeSettingChannel.
		_settingsChannel = New OsiChannel
	End Sub
	Private Sub disposeSettingChannel()
		' Calls after the first find Nothing and do nothing.
		If _settingsChannel Is Nothing Then Exit Sub
		_settingsChannel.Dispose()
		' The field is cleared after Dispose so later code sees no channel rather than a disposed
		' one.
		_settingsChannel = Nothing
	End Sub

#End Region

End Class
End Namespace
