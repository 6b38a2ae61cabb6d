' Wraps a failure to bind with a given type in an exception whose message names that type's Name
' and keeps the original error as the inner exception.
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes

    Public Class ExPointStreamReaderBindingException
        Inherits Exception
        Implements IException

#Region " Constructors "

        Public Sub New(type As Type, ByVal innerException As Exception)
            MyBase.New(String.Format("Binding with {0} failed. See innerException for more information.", type.Name), innerException)
        End Sub

#End Region

    End Class

End Namespace
