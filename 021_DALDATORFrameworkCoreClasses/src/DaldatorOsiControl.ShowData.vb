' Holds state shared by the live save handlers. _nextUpdateDate is when saveSample may next
' refresh the header or saveAuto may next flush. _autoSave_missedCounter counts steps gathered
' since the last flush.
Option Explicit On
Option Strict On
Option Compare Binary

Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.Helper
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Structures

Namespace DALDATOR.Framework.Core.Classes
Partial Public Class DaldatorOsiControl

#Region "DALDATOR.Framework.Core.INTERFACEs.IOsiControl Members"

#Region " Options "

#End Region

#Region " ReadOnly Properties - Other Methods - Events "

	Private _nextUpdateDate As Date
	Private _autoSave_missedCounter As Integer
#End Region

#End Region

End Class
End Namespace
