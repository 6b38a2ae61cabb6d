' Exception for a rejected file extension, catchable as a plain Exception or through IException.
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes

    Public Class ExFileExtentionException
        Inherits Exception
        Implements IException

        ''' <summary>
        ''' The default message comes from Messages.BadExtention.
        ''' </summary>
        Public Sub New()
            MyBase.New(Framework.Core.Helper.Messages.BadExtention)
        End Sub

        ''' <summary>
        ''' Lets callers supply their own text in place of the default message.
        ''' </summary>
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

    End Class

End Namespace
