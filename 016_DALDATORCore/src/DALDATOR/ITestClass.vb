' Contract for an object linked to another ITestClass through a setter and a property.
Imports DALDATOR.Core
Namespace Global.DALDATOR
Public Interface ITestClass
    Inherits Core.INTERFACEs.IBaseClassEx

    Sub SetTestClass(ByVal value As ITestClass)
    ReadOnly Property TestClass As ITestClass
    Sub ShowClassName()

End Interface
End Namespace
