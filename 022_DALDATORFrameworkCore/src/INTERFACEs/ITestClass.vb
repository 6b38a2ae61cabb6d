' Base-class-derived test contract with a settable inner ITestClass and a ShowClassName command.
Imports System.ComponentModel

Namespace INTERFACEs

  Public Interface ITestClass
    Inherits IBaseClassEx

    Sub SetTestClass(value As ITestClass)
    ReadOnly Property TestClass As ITestClass

    Sub ShowClassName()

  End Interface

End Namespace
