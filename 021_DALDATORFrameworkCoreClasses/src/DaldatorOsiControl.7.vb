' Keeps the channels in step with the control's size and lets a double click reset the view. A
' double click shows the total clip and repaints before the base handler runs.
Option Explicit On
Option Strict On
Option Compare Binary

Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Drawings
Imports DALDATOR.Framework.Core.Helper
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Core.EventArgs

Namespace DALDATOR.Framework.Core.Classes
Partial Public Class DaldatorOsiControl


#Region " Load "
	Private Sub DALDATORCarSystemControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs)
		' Only channels of the Different unique state take the control's current clip rectangle
		' here.
		For Each channel As IOsiChannel In Me.OsiChannels(UniqueState.Different)
			channel.SetClipRectangle(Me.ClipRectangle)
		Next
	End Sub

	Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
		ShowTotalClip()
		Refresh()
		MyBase.OnMouseDoubleClick(e)
	End Sub

#End Region
End Class
End Namespace
