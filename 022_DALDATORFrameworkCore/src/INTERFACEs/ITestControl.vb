' Extends ITestClass with a settable inner ITestControl, set through SeTestControl.
Namespace INTERFACEs

  Public Interface ITestControl

    Inherits ITestClass

    Sub SeTestControl(value As ITestControl)
    ReadOnly Property TestControl As ITestControl

  End Interface

End Namespace
