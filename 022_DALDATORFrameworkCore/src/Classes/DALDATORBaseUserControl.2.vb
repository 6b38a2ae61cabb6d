' Defines DALDATORTestClass, a DALDATORBaseClassEx that implements ITestClass by returning itself
' and reports its class name on demand and on disposal through modal message boxes. The
' DALDATOREmpytTestControl block above it is excluded from compilation by #If False.
Imports System.ComponentModel
Imports DALDATOR.Framework.Core.Classes.ApplicationEx
Imports DALDATOR.Framework.Core.Helper
Imports DALDATOR.Framework.Core.INTERFACEs
Namespace Classes
#If False Then ' DALDATOREmpytTestControl is built from 016_DALDATORCore/src/Classes/DALDATOREmpytTestControl.Designer.vb
<ToolboxBitmap("C:\DALDATOR\FrameWork\Core\Control\Resources\LUMA16x16.png")> _
Partial Public Class DALDATOREmpytTestControl
    Inherits DALDATORBaseUserControl

#Region "Constructors/Destructors"

    ''' <summary>
    ''' Wraps this control in a new DALDATORBaseClassEx; the second argument is left Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        NewDaldatorControl( _
                         New DALDATORBaseClassEx(Me), Nothing)


        ' Add any initialization after the InitializeComponent() call.

    End Sub

#End Region

#Region "Properties"
#End Region

#Region "Events"

    Private Sub DALDATOREmpytControlEx_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed

    End Sub

#End Region

End Class
#End If

''' <summary>
''' Generic Test Class
''' </summary>
Public Class DALDATORTestClass
    Inherits DALDATORBaseClassEx
    Implements ITestClass

    Public Sub New()
        MyBase.New(True)
    End Sub
    Public Sub SetTestClass(ByVal value As ITestClass) Implements ITestClass.SetTestClass
    End Sub
    Public Sub ShowClassName()
        ' The message box is modal and blocks the calling thread until dismissed.
        MsgBox(BaseClass.ClassName & " created successed ", MsgBoxStyle.Information)
    End Sub
    Public Overrides Sub Dispose()
        ' Guard makes repeated calls return without disposing the base or showing the box again.
        If IsDisposed Then Exit Sub
        MyBase.Dispose()
        ' The base is disposed first, so BaseClass must still answer ClassName here. Replace turns
        ' "BaseClassEx" into "DALDATORTestClass", "DALDATORBaseUserControl" into
        ' BaseClass.ClassName, and each "§" into CR LF, so "§§" gives two line breaks before ";)".
        MsgBox("Implemented ""BaseClassEx"" in ""DALDATORBaseUserControl"" Disposed §§;)".Replace("BaseClassEx", _
                                                                                               GetType(DALDATORTestClass). _
                                                                                                   Name). _
            Replace("DALDATORBaseUserControl", BaseClass.ClassName).Replace("§", Chr(13) & Chr(10)), MsgBoxStyle.Information)
    End Sub
    ''' <summary>
    ''' The instance itself satisfies ITestClass, so no separate object is kept.
    ''' </summary>
    Public ReadOnly Property TestClass() As ITestClass
        Get
            Return Me
        End Get
    End Property
End Class
End Namespace
