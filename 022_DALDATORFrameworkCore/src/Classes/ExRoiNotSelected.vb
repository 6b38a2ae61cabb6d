' Exception with no inner cause. Its parameterless constructor takes its text from the shared
' Messages.RoiNotSelected entry.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Helper


Namespace Classes
Public Class ExRoiNotSelected : Inherits Exception : Implements INTERFACEs.IException

    Sub New()
        MyBase.New(DALDATOR.Framework.Core.Helper.Messages.RoiNotSelected)
    End Sub

    Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

End Class
End Namespace
