' Combines the UI event, function and property contracts into one interface and adds a settable
' base Type, reported by BaseType, plus a settable IBaseUI reference. It is marked with
' ExpandableObjectConverter, the standard converter that shows an object's members as an
' expandable node in property grids.
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Threading.Thread

Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.DataBinding
Namespace INTERFACEs

    <TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))>
    Public Interface IBaseUI : Inherits IBaseUIEvent, IBaseUIFunction, IBaseUIProperty

#Region "Properties"
        Sub SetBaseUI(ByVal value As IBaseUI)
        Sub SetBaseType(ByVal value As Type)
        ReadOnly Property BaseType() As Type
        ReadOnly Property IsInherited() As Boolean
        ReadOnly Property IsInstance() As Boolean

#End Region 'Property

    End Interface 'IBaseUI

End Namespace
