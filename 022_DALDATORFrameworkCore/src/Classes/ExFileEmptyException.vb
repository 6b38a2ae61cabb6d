' Exception type for an empty file that can be caught as a plain Exception or through the
' IException interface.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Helper

Namespace Classes

Public Class ExFileEmptyException : Inherits Exception : Implements INTERFACEs.IException

    Sub New()
        ' Without an argument, the message is Messages.FileEmpty.
        MyBase.New(DALDATOR.Framework.Core.Helper.Messages.FileEmpty)
    End Sub

    ''' <summary>
    ''' The caller's text replaces the default message and is passed through unchanged.
    ''' </summary>
    Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

End Class
End Namespace
