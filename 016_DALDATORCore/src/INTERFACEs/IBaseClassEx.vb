Imports System.ComponentModel

Namespace INTERFACEs
    ''' <summary>
    ''' Wrapper around a DALDATORBaseClass that passes on its errors, settings events and disposal.
    ''' </summary>
    <Description("BaseClassEx")>
    Public Interface IBaseClassEx : Inherits IDisposableEx, IBaseClassHelpers, IErrorEvents, IBaseSettingsEvent
        ReadOnly Property BaseClass As Classes.DALDATORBaseClass
        Sub SetBaseClass(ByVal value As Classes.DALDATORBaseClass)
        ReadOnly Property BaseClassEx As IBaseClassEx
        Sub SetBaseClassEx(ByVal value As IBaseClassEx)
        ReadOnly Property IsDisposing As Boolean
    End Interface
End Namespace
