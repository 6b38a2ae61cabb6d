' Defines an ExNullParamException for an absent DALDATORBaseClass. Each constructor passes the
' base constructor a text naming what is absent: the default class name, a caller's name, or the
' name followed by a container type.
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
    <DebuggerNonUserCodeAttribute()>
    Public Class ExNullBaseClassException
        Inherits ExNullParamException
        Implements IException

        Public Sub New()
            MyBase.New("DALDATORBaseClass")
        End Sub

        Public Sub New(vClassName As String)
            MyBase.New(vClassName)
        End Sub

        Public Sub New(ByVal vContainerType As Type)
            MyBase.New("DALDATORBaseClass for " & vContainerType.ToString)
        End Sub

    End Class
End Namespace
