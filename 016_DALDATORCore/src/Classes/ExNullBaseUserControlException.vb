' Defines an ExNullParamException for an absent DALDATORBaseUserControl. It passes either the bare
' control name or the name followed by the container type's text.
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
    <DebuggerNonUserCodeAttribute()>
    Public Class ExNullBaseUserControlException
        Inherits ExNullParamException
        Implements IException
        Public Sub New()
            MyBase.New("DALDATORBaseUserControl")
        End Sub

        Public Sub New(ByVal vContainerType As Type)
            MyBase.New("DALDATORBaseUserControl for " & vContainerType.ToString)
        End Sub

    End Class

End Namespace
