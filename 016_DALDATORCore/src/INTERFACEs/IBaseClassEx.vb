Imports System.ComponentModel

Namespace INTERFACEs
    ''' <summary>
    ''' Adds IDisposableEx to IBaseClass; declares no members of its own.
    ''' </summary>
    <Description("BaseClassEx")>
    Public Interface IBaseClassEx : Inherits IDisposableEx, IBaseClass
    End Interface
End Namespace
