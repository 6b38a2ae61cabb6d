' Extends ITestClass with a setter and a property linking another ITestControl.
Imports DALDATOR.Core
Namespace Global.DALDATOR
Public Interface ITestControl
    Inherits ITestClass

    Sub SeTestControl(ByVal value As ITestControl)
    ReadOnly Property TestControl As ITestControl

End Interface
End Namespace
