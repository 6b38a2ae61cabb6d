' Test class built on DALDATORBaseClassEx that reports its own creation and disposal to the user
' through message boxes.
Imports DALDATOR.Core
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Classes
Namespace Global.DALDATOR
Public Class DALDATORTestClass
    Inherits DALDATORBaseClassEx
    Implements ITestClass

    Public Sub New()
        MyBase.New(True)
    End Sub

    Public Sub SetTestClass(ByVal value As ITestClass) Implements ITestClass.SetTestClass
    End Sub

    Public Sub ShowClassName() Implements ITestClass.ShowClassName
        ' Reads the class name from BaseClass.
        MsgBox(BaseClass.ClassName & " created successed ", MsgBoxStyle.Information)
    End Sub

    Public Overrides Sub Dispose()
        ' The IsDisposed guard makes a repeated Dispose call return at once, with no second base
        ' Dispose and no second message box.
        If IsDisposed Then Exit Sub
        MyBase.Dispose()

        ' "BaseClassEx" becomes this type's name, "DALDATORBaseUserControl" becomes the class
        ' name, and each § becomes a line break.
        MsgBox("Implemented ""BaseClassEx"" in ""DALDATORBaseUserControl"" Disposed §§;)".Replace("BaseClassEx", GetType(DALDATORTestClass).Name).Replace("DALDATORBaseUserControl", BaseClass.ClassName).Replace("§", vbCrLf), MsgBoxStyle.Information)
    End Sub

    Public ReadOnly Property TestClass() As ITestClass Implements ITestClass.TestClass
        Get
            ' Returns Me, so ITestClass consumers get this instance itself.
            Return Me
        End Get
    End Property
End Class
End Namespace
