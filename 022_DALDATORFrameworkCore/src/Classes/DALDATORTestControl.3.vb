Namespace Classes
    <Global.System.Drawing.ToolboxBitmap("C:\DALDATOR\FrameWork\Core\Control\Resources\LUMA16x16.png")> _
    Partial Public Class DALDATORTestControl
        Implements INTERFACEs.ITestControl

        ''' <summary>
        ''' TestClass and ShowClassName depend on SetTestClass having stored a test class. Here
        ''' SetTestClass is handed to NewDaldatorControl together with a new DALDATORTestClass.
        ''' </summary>
        Public Sub New()

            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.
            NewDaldatorControl(New DALDATORTestClass, AddressOf SetTestClass)

        End Sub

#Region "        INTERFACE"

        Protected Overridable Sub SetNewControl(ByVal value As INTERFACEs.ITestControl)
        End Sub

        ''' <summary>
        ''' The base SetNewControl is empty, so only an override gives this call an effect.
        ''' </summary>
        Private Sub SeTestControl(ByVal value As INTERFACEs.ITestControl) Implements INTERFACEs.ITestControl.SeTestControl
            SetNewControl(value)
        End Sub

        Protected Overridable Sub SetTestClass(ByVal value As INTERFACEs.ITestClass) Implements INTERFACEs.ITestClass.SetTestClass
            _vToImplementedDerivedClass = value
        End Sub

        ''' <summary>
        ''' Throws NullReferenceException if no test class has been stored yet.
        ''' </summary>
        Public Overridable Sub ShowClassName() Implements INTERFACEs.ITestClass.ShowClassName
            _vToImplementedDerivedClass.ShowClassName()
        End Sub

        Public Overridable ReadOnly Property TestControl() As INTERFACEs.ITestControl Implements INTERFACEs.ITestControl.TestControl
            Get
                Return Me
            End Get
        End Property

        Public Overridable ReadOnly Property TestClass() As INTERFACEs.ITestClass
            Get
                Return _vToImplementedDerivedClass
            End Get
        End Property

#End Region

    End Class

End Namespace
