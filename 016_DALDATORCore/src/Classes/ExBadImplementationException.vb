' Defines a NotImplementedException marked with IException. The named constructor puts the routine
' name in front of the framework's default not-implemented message, separated by one space.
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
    <DebuggerNonUserCodeAttribute()>
    Public Class ExBadImplementationException
        Inherits NotImplementedException
        Implements IException
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal vRoutineName As String)
            MyBase.New(String.Format("{0} {1}", vRoutineName, New NotImplementedException().Message))
        End Sub
    End Class
End Namespace
