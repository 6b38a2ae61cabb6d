' Menu item that starts troubleshooting for the single item held in its T property. The device
' manager is read from T during construction, so T must not be null there. The item is enabled
' only while T reports FindSolutionRequired, and a click calls T.FindSolution.
Option Strict Off

Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums
Imports System.Windows.Forms
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.MyCore
Imports System.Drawing

Namespace Classes
Public Class ToolMenuItemDeviceManager__FindSolution__T
    Inherits ToolMenuItemDeviceManagercore
    Public Sub New(ByVal T As IT)
        MyBase.New(T.DeviceManager)
        Me.Image = DALDATOR.Core.Common.DeviceManager.Images.DeviceManger.Image_search_16
        _T = T
    End Sub
    ''' <summary>
    ''' The reference to T is dropped after the base dispose, so this menu item no longer holds it.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
        _T = Nothing
    End Sub
    ''' <summary>
    ''' The base handler runs first and the caption and tooltip are set afterwards, so these values
    ''' replace anything the base assigns.
    ''' </summary>
    Protected Overrides Sub OnLanguageChanged(ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs)
        MyBase.OnLanguageChanged(e)
        Dim [Text] As String : [Text] = "Troubleshoot this single item"
        Dim ToolTipText As String : ToolTipText = "Troubleshoots this single item"
        If e.Language IsNot Nothing Then
            [Text] = e.Language.Get(TranslateDeviceManager.menu_T, [Text])
            ToolTipText = e.Language.Get(TranslateDeviceManager.menu_T_ToolTipText, ToolTipText)
        End If
        Me.Text = [Text]
        SetToolTipText(ToolTipText)
    End Sub
    Public Overrides ReadOnly Property FunctionEnabled() As Boolean
        Get
            If Me.T Is Nothing Then Return False
            If DeviceManager Is Nothing Then Return False
            Return Me.T.FindSolutionRequired
        End Get
    End Property
    Public Overrides Function FunctionMethod() As Boolean
        Me.T.FindSolution()
        Return True
    End Function
    Private _T As IT
    Public Overridable ReadOnly Property T() As IT
        Get
            Return _T
        End Get
    End Property
End Class
End Namespace
