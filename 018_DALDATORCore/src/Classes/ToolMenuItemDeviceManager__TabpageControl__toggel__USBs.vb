' Toggle item for the USB pane; each click flips the Window.USBs flag in ShownWindows.
Imports DALDATOR.Core.INTERFACEs
Imports System.Windows.Forms
Imports DALDATOR.Core.Enums

Namespace Classes
Public Class ToolMenuItemDeviceManager__TabpageControl__toggel__USBs
    Inherits ToolMenuItemDeviceManager__TabpageControl__toggel__core

    Public Sub New(ByVal tabPageControl As DeviceManagerTabControl)
        MyBase.New(tabPageControl)
    End Sub
    ''' <summary>
    ''' Evaluated on every read. It returns the tabUSB translation from the device manager's
    ''' language when the tab control, its device manager and that language all exist, and "USB"
    ''' otherwise. The device manager is reached here through ILanguageProperty.
    ''' </summary>
    Public Overrides ReadOnly Property ItemText() As String
        Get
            Dim _default As String = "USB"
            If TabPageControl IsNot Nothing Then
                Dim _T As ILanguageProperty = TabPageControl.DeviceManager
                If _T IsNot Nothing Then
                    Dim _Tlang As ILanguage = _T.Language
                    If _Tlang IsNot Nothing Then
                        Return _Tlang.Get(TranslateDeviceManager.tabUSB, _default)
                    End If
                End If
            End If
            Return _default
        End Get
    End Property
    Public Overrides ReadOnly Property ItemWindow() As DeviceManagerTabControl.Window
        Get
            Return DeviceManagerTabControl.Window.USBs
        End Get
    End Property
End Class
End Namespace
