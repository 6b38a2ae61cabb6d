' Exception implementing IException whose only constructor sets a fixed message naming the type
' through NameOf.
Namespace Classes
    <DebuggerNonUserCode>
    Public Class ExTestException
        Inherits System.Exception
        Implements DALDATOR.Framework.Core.INTERFACEs.IException

        <DebuggerNonUserCode>
        Public Sub New()
            MyBase.New($"This exception was created by '{NameOf(ExTestException)}' !")
        End Sub
    End Class
End Namespace
