' Defines a programming-error exception marked with IException, with a fixed message. The wrapping
' constructor appends two line breaks and the cause's full ToString to the message instead of
' setting InnerException.
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Public Class ExErrorProgramingException
        Inherits Exception
        Implements IException

        Public Sub New()
            MyBase.New("Example Devices Inc.: Error programming !")
        End Sub
        Public Sub New(ByVal vInnException As Exception)
            ' vInnException must not be Nothing, since its ToString is called while the message is
            ' built.
            MyBase.New("Example Devices Inc.: Error programming !" & vbNewLine & vbNewLine & vInnException.ToString())
        End Sub
    End Class
End Namespace
