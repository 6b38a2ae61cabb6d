' Exception type for a grabber that is not found, catchable as a plain Exception or through the
' IException interface.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Helper

Namespace Classes
Public Class ExGrabberNotFoundException : Inherits Exception : Implements INTERFACEs.IException

    Sub New()
        ' Without an argument, the message is Messages.GrabberNotFound.
        MyBase.New(DALDATOR.Framework.Core.Helper.Messages.GrabberNotFound)
    End Sub

    ''' <summary>
    ''' The caller's text replaces the default message and is passed unchanged to the base
    ''' Exception.
    ''' </summary>
    Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

End Class
End Namespace
