' Exception that wraps a load failure. The single-argument constructor borrows its text from a
' newly built ExNullLutException, so both share one message.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Helper

Namespace Classes
Public Class ExThermoReaderLUTLoadException : Inherits Exception : Implements INTERFACEs.IException

    Sub New(ByVal reason As Exception)
        MyBase.New((New ExNullLutException).Message, reason)
    End Sub

    Sub New(ByVal message As String, ByVal reason As Exception)
        MyBase.New(message, reason)
    End Sub

End Class
End Namespace
