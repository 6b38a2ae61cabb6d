' Defines the exception for a lookup table of ABCD items that is not initialized or is empty,
' using a default message or the caller's.
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
    <DebuggerNonUserCodeAttribute()>
    Public Class ExNullABCDException
        Inherits Exception
        Implements IException

        Public Sub New()
            MyBase.New("Lookup table ABCD-items not initialzed or empty")
        End Sub

        Public Sub New(vMessage As String)
            MyBase.New(vMessage)
        End Sub

    End Class

End Namespace
