' Wraps an ITestClass inside a user control: ShowClassName is passed on to the held test class,
' and TestClass returns it. The constructor hands a new DALDATORTestClass and the SetTestClass
' callback to the base control. The field is written only through SetTestClass, and each interface
' setter routes to an overridable protected method.
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes
    ''' <summary>
    ''' daldator test control class, derived from user control object 
    ''' </summary>
    ''' <remarks></remarks>
    <System.Drawing.ToolboxBitmap("C:\DALDATOR\FrameWork\Core\Control\Resources\LUMA16x16.png")>
    Partial Public Class DALDATORTestControl
        Inherits DALDATORBaseUserControl
        Implements INTERFACEs.ITestControl

        ''' <summary>
        ''' Stays Nothing until SetTestClass runs; ShowClassName and TestClass both read it.
        ''' </summary>
        Private WithEvents _vToImplementedDerivedClass As ITestClass

#Region "new / load ..."

        ''' <summary>
        ''' the new code
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            InitializeComponent()

            ' A new DALDATORTestClass and the SetTestClass callback are handed to the base
            ' control.
            Call MyBase.NewDaldatorControl(New DALDATORTestClass, AddressOf SetTestClass)
        End Sub

#End Region

#Region "ITest Class Interface"

        ''' <summary>
        ''' Empty here, so SeTestControl has no effect unless a derived control overrides this.
        ''' </summary>
        Protected Overridable Overloads Sub SetNewControl(ByVal value As ITestControl)

        End Sub

        Private Overloads Sub SeTestControl(ByVal value As ITestControl) Implements INTERFACEs.ITestControl.SeTestControl
            SetNewControl(value)
        End Sub

        ''' <summary>
        ''' An override that skips this base call leaves the field unset.
        ''' </summary>
        Protected Overridable Overloads Sub SetTestClass(ByVal value As ITestClass)
            _vToImplementedDerivedClass = value
        End Sub

        Private Sub ITestClass_SetTestClass(ByVal value As INTERFACEs.ITestClass) Implements INTERFACEs.ITestClass.SetTestClass
            SetTestClass(value)
        End Sub

        ''' <summary>
        ''' SetTestClass must run first; while the field is Nothing, this call raises a
        ''' NullReferenceException.
        ''' </summary>
        Public Overridable Overloads Sub ShowClassName() Implements INTERFACEs.ITestClass.ShowClassName
            Call _vToImplementedDerivedClass.ShowClassName()
        End Sub

#End Region

#Region "derived classes - code"

        Public Overridable ReadOnly Property TestControl As INTERFACEs.ITestControl Implements INTERFACEs.ITestControl.TestControl
            Get
                Return Me
            End Get
        End Property

        Public Overridable ReadOnly Property TestClass As INTERFACEs.ITestClass Implements INTERFACEs.ITestControl.TestClass
            Get
                ' Returns Nothing until SetTestClass has run.
                Return _vToImplementedDerivedClass
            End Get
        End Property

#End Region

    End Class

End Namespace
