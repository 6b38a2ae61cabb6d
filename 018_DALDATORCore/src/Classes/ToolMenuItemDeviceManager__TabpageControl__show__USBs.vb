' Show item for the USB pane. A click adds Window.USBs to ShownWindows, and when a language is
' loaded the label "USB" is looked up as its own key.
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
Public Class ToolMenuItemDeviceManager__TabpageControl__show__USBs
    Inherits ToolMenuItemDeviceManager__TabpageControl__show__core

    Public Sub New(ByVal tabPageControl As DeviceManagerTabControl)
        MyBase.New(tabPageControl)
    End Sub
    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "USB"
        End Get
    End Property
    Public Overrides ReadOnly Property ItemWindow() As DeviceManagerTabControl.Window
        Get
            Return DeviceManagerTabControl.Window.USBs
        End Get
    End Property
End Class
End Namespace
