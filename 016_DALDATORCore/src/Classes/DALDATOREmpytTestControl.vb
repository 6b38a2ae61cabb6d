Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports DALDATOR.Core.Classes

Namespace Classes
<ToolboxBitmap("C:\DALDATOR\FrameWork\Core\Control\Resources\LUMA16x16.png")> _
Public Class DALDATOREmpytTestControl

    ''' <summary>
    ''' InitializeComponent runs first, then a DALDATORBaseClassEx bound to Me is attached, with no
    ''' derived-class delegate.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' Add the InitializeComponent() call after the BaseClass. 
        InitializeComponent()
        ' Add the implementation code of the BaseClass after ...
        MyBase.NewDaldatorControl(New DALDATORBaseClassEx(Me), Nothing)

    End Sub

    Private Sub DALDATOREmpytControlEx_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed

    End Sub

End Class
End Namespace
