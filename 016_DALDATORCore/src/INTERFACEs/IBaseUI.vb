Imports System.ComponentModel

Namespace INTERFACEs
    ''' <summary>
    ''' Bundles the UI event, function and property parts, and adds references to the UI object and
    ''' its base type.
    ''' </summary>
    <TypeConverter(GetType(ExpandableObjectConverter))> _
    Public Interface IBaseUI
        Inherits IBaseUIEvent, IBaseUIFunction, IBaseUIProperty, IBaseType


#Region "Reference-Obj"

        Sub SetBaseUI(ByVal value As IBaseUI)
        Sub SetBaseType(ByVal value As Type)


#End Region

    End Interface
End Namespace
