Option Explicit On
Option Strict On
Option Compare Binary

Imports DALDATOR.Framework.Core.INTERFACEs

Namespace DALDATOR.Framework.Core.Classes
Partial Public Class DaldatorOsiControl

#Region " Set Channel To Be Created "

	Public Sub SetOsiChannelTemplate(ByVal value As IOsiChannel) Implements INTERFACEs.IOsiControl.SetOsiChannelTemplate
		' Only the template's type is used; its property values are not copied.
		If _OsiChannelTemplate Is value Then Exit Sub
		_OsiChannelTemplate = value
	End Sub
	''' <summary>
	''' Creates a new instance of a channel with the same type as the Me.OsiChannelTemplate.
	''' <para>If Me.OsiChannelTemplate is nothing then it creates instance of OsiChannel.</para>
	''' </summary>
	Protected Overridable Function CreateOsiChannel() As IOsiChannel Implements INTERFACEs.IOsiControl.CreateOsiChannel
		If OsiChannelTemplate Is Nothing Then Return New OsiChannel
		' Activator.CreateInstance needs a public parameterless constructor on the template type,
		' or it throws MissingMethodException.
		Return DirectCast(Activator.CreateInstance(Me.OsiChannelTemplate.GetType), IOsiChannel)
	End Function

#End Region

End Class
End Namespace
