' Defines a cancellation exception marked with IException. Its message is the shared Canceled text
' unless the caller supplies one.
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Public Class ExCancelException
        Inherits Exception
        Implements IException

        Public Sub New()
            MyBase.New(Helper.Messages.Canceled)
        End Sub

        Public Sub New(ByVal vMessage As String)
            MyBase.New(vMessage)
        End Sub
    End Class
End Namespace
