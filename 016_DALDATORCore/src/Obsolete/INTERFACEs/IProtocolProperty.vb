' Read-only Duration as a Long; SetDuration is on IRecievedDataFunction.
Imports System.ComponentModel
Namespace Obsolete.INTERFACEs
    <System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> Public Interface IProtocolProperty
        ReadOnly Property Duration() As Long
    End Interface
End Namespace
