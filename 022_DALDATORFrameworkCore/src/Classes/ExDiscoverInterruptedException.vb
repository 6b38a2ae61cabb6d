' Exception for an interrupted discover run. The single-argument constructor fills in the shared
' DiscoverAbort text and keeps the cause as the inner exception.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Helper

Namespace Classes
Public Class ExDiscoverInterruptedException : Inherits Exception : Implements INTERFACEs.IException

    Sub New(ByVal reason As Exception)
        MyBase.New(DALDATOR.Framework.Core.Helper.Messages.DiscoverAbort, reason)
    End Sub

    Sub New(ByVal message As String, ByVal reason As Exception)
        MyBase.New(message, reason)
    End Sub

End Class
End Namespace
