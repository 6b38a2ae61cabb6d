' Exception type for a bad format that can be caught as a plain Exception or through the
' IException interface.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Helper

Namespace Classes

Public Class ExFileFormatException : Inherits Exception : Implements INTERFACEs.IException

    Sub New()
        ' Without an argument, the message is Messages.BadFormat.
        MyBase.New(DALDATOR.Framework.Core.Helper.Messages.BadFormat)
    End Sub

    ''' <summary>
    ''' The caller's text replaces the default message and is handed unchanged to the base
    ''' Exception.
    ''' </summary>
    Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

End Class
End Namespace
