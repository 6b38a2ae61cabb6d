' Hosts a DALDATORTestClass inside a user control and serves ITestClass calls by forwarding them
' to the instance SetTestClass last stored. The constructor hands both the new instance and
' SetTestClass to NewDaldatorControl, and the field is filled only when that delegate is invoked.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.UserControl

Namespace Classes
    <System.Drawing.ToolboxBitmap("C:\DALDATOR\FrameWork\Core\Control\Resources\LUMA16x16.png")> _
    Public Class DALDATORTestControl
        Inherits DALDATORBaseUserControl
        Implements ITestControl

#Region " Shared "

#Region " Constructeurs "

        Public Sub New()

            InitializeComponent()

            MyBase.NewDaldatorControl(New DALDATORTestClass, AddressOf SetTestClass)

        End Sub

#End Region

#End Region

#Region " ITestControl "

#Region " Read "

#Region " Set "

        Protected Overridable Sub SetNewControl(ByVal value As ITestControl) Implements ITestControl.SeTestControl

        End Sub
#End Region

#End Region

#End Region

#Region " ITestClass "

#Region " Write "

#Region " Set "

        Private WithEvents _vToImplementedDerivedClass As ITestClass

        Protected Overridable Sub SetTestClass(ByVal value As ITestClass) Implements ITestClass.SetTestClass

            Me._vToImplementedDerivedClass = value

        End Sub
#End Region

        Public Overridable Sub ShowClassName() Implements ITestClass.ShowClassName

            ' Throws NullReferenceException if SetTestClass has not yet stored an instance.
            Me._vToImplementedDerivedClass.ShowClassName()

        End Sub

#End Region

#Region " Read "

        Public Overridable ReadOnly Property TestControl() As ITestControl Implements DALDATOR.ITestControl.TestControl

            Get
                Return Me
            End Get

        End Property

        ''' <summary>
        ''' Returns the stored instance, which is Nothing until SetTestClass runs.
        ''' </summary>
        Public Overridable ReadOnly Property TestClass() As ITestClass Implements ITestClass.TestClass

            Get
                Return Me._vToImplementedDerivedClass
            End Get

        End Property

#End Region

#End Region

    End Class

End Namespace
