' Passes the X-grid history board count to each channel. The control keeps no copy, so only
' channels present at the call get the value.
Option Explicit On
Option Strict On
Option Compare Binary

Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace DALDATOR.Framework.Core.Classes
Partial Public Class DaldatorOsiControl

#Region " DALDATOR.Framework.Core.INTERFACEs.IOsiControl non members"

	Public Overridable Sub SetRangeXgridHistoryBoardCount(ByVal value As Integer)
		For Each channel As IOsiChannel In OsiChannels
			channel.SetRangeXgridHistoryBoardCount(value)
		Next
	End Sub

#End Region

#Region " NONSTANDARD "

#End Region

#Region "IIFotGraphControl non members"


#End Region

End Class
End Namespace
