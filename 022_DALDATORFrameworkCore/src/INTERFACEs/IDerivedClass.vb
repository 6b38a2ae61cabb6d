' Holds a derived class as an Object, set through SetDerivedClass; the declared delegate type
' takes an IBaseClassEx instead of an Object.
Imports System.ComponentModel

Imports DALDATOR
Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Core.EventArgs

Namespace INTERFACEs
    <TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))>
    Public Interface IDerivedClass
        Delegate Sub SetDerivedClassDelegate(ByVal value As IBaseClassEx)
        Sub SetDerivedClass(ByVal value As Object)
        ReadOnly Property DerivedClass() As Object
    End Interface

End Namespace
