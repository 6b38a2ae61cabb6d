' A control that sends ITestClass calls to a stored test object. The constructor hands a new
' DALDATORTestClass and the SetTestClass callback to NewDaldatorControl. ShowClassName and
' TestClass read only what SetTestClass stored.
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes
    <ToolboxBitmap("C:\DALDATOR\FrameWork\Core\Control\Resources\SYBERIO16x16.png")>
    Public Class DALDATORTestControl
        Implements ITestControl

        Private WithEvents _vToImplementedDerivedClass As ITestClass

        Public Sub New()
            ' This call is required by the designer.
            InitializeComponent()

            ' Runs after InitializeComponent, so the designer parts exist before the test object
            ' is attached.
            MyBase.NewDaldatorControl(New DALDATORTestClass, AddressOf SetTestClass)
        End Sub

        Protected Overridable Overloads Sub SetNewControl(value As ITestControl) Implements ITestControl.SeTestControl
        End Sub

        Protected Overridable Overloads Sub SetTestClass(value As ITestClass) Implements ITestClass.SetTestClass
            _vToImplementedDerivedClass = value
        End Sub

        Public Overridable Overloads Sub ShowClassName() Implements ITestClass.ShowClassName
            ' Throws NullReferenceException if SetTestClass has not stored an object yet.
            _vToImplementedDerivedClass.ShowClassName()
        End Sub

        Public Overridable ReadOnly Property TestControl As ITestControl Implements ITestControl.TestControl
            Get
                Return Me
            End Get
        End Property

        Public Overridable ReadOnly Property TestClass As ITestClass Implements ITestControl.TestClass
            Get
                Return _vToImplementedDerivedClass
            End Get
        End Property
    End Class

End Namespace
