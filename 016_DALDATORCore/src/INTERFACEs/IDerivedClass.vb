Imports System.ComponentModel

Namespace INTERFACEs

    <TypeConverter(GetType(ExpandableObjectConverter))> _
    Public Interface IDerivedClass

#Region "Custom"

        Sub SetDerivedClass(ByVal value As Object)
        ReadOnly Property DerivedClass() As Object

#End Region

        ''' <summary>
        ''' Nested delegate. Outside this interface it is referenced as
        ''' IDerivedClass.SetDerivedClassDelegate, for example by
        ''' IBaseUserControl.NewDaldatorControl.
        ''' </summary>
        Delegate Sub SetDerivedClassDelegate(ByVal value As IBaseClassEx)

    End Interface
End Namespace
