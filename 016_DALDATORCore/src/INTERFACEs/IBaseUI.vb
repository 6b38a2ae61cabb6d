' Combines the UI event, function and property contracts with IBaseType and adds reference setters
' plus read-only state flags. SetBaseUI and SetBaseType have no getters here, and GuiEnabled is
' changed through SetGuiEnabled in IBaseUIFunction.
Imports System.ComponentModel

Namespace INTERFACEs
    <TypeConverter(GetType(ExpandableObjectConverter))> _
    Public Interface IBaseUI
        Inherits IBaseUIEvent, IBaseUIFunction, IBaseUIProperty, IBaseType


#Region "Reference-Obj"

        Sub SetBaseUI(ByVal value As IBaseUI)
        Sub SetBaseType(ByVal value As Type)

        Sub SetBaseClassEx(ByVal value As IBaseClassEx)
        ReadOnly Property BaseClassEx() As IBaseClassEx
        ReadOnly Property BaseClass() As Classes.DALDATORBaseClass
        ReadOnly Property IsError() As Boolean
        ReadOnly Property IsDisposed() As Boolean
        ReadOnly Property IsDisposing() As Boolean
        ReadOnly Property IsClosing() As Boolean
        ReadOnly Property GuiEnabled() As Boolean
        ReadOnly Property GuiUpdateEnabed() As Boolean


#End Region

    End Interface
End Namespace
