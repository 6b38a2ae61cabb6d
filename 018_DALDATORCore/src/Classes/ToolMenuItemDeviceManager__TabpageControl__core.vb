' Base for menu items bound to a DeviceManagerTabControl. Subclasses supply FunctionMethod,
' FunctionEnabled and FunctionChecked, and SetState maps them onto Enabled and Checked. Clicked
' runs FunctionMethod and sends any exception to the device manager's ShowException, or to a
' message box when there is no device manager.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums
Imports System.Windows.Forms
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.MyCore

Namespace Classes
Public MustInherit Class ToolMenuItemDeviceManager__TabpageControl__core
    Inherits ToolMenuItemBase
    Private _tabPageControl As DeviceManagerTabControl

    Public MustOverride Function FunctionMethod() As Boolean
    Public MustOverride ReadOnly Property FunctionEnabled() As Boolean
    Public MustOverride ReadOnly Property FunctionChecked() As Boolean
    ''' <summary>
    ''' SetState runs inside this constructor, so the overridden FunctionEnabled and FunctionChecked
    ''' are called before any derived constructor body runs. The tab control is already stored at
    ''' that point.
    ''' </summary>
    Public Sub New(ByVal tabPageControl As DeviceManagerTabControl)
        _tabPageControl = tabPageControl
        SetState()
        SetToolTipText(String.Empty)
    End Sub
    Protected Overrides Sub Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            FunctionMethod()
        Catch ex As Exception
            If _tabPageControl IsNot Nothing AndAlso _tabPageControl.DeviceManager IsNot Nothing Then
                _tabPageControl.DeviceManager.ShowException(ex)
            Else
                MsgBox(ex.Message, MsgBoxStyle.Critical)
            End If
        End Try
    End Sub
    Protected Overrides Sub SetState()
        If TabPageControl Is Nothing Then
            MyBase.Enabled = False
            MyBase.Checked = False
        Else
            MyBase.Enabled = FunctionEnabled
            MyBase.Checked = FunctionChecked
        End If
    End Sub

    Public Overridable ReadOnly Property TabPageControl() As DeviceManagerTabControl
        Get
            Return _tabPageControl
        End Get
    End Property
End Class
End Namespace
