' Show item for the setup-drivers pane. A click adds Window.DRVs_setup to ShownWindows without
' removing anything, and the caption "Drivers (setup)" is also its translation key.
Namespace Classes
Public Class ToolMenuItemDeviceManager__TabpageControl__show__DRVs__setup
    Inherits ToolMenuItemDeviceManager__TabpageControl__show__core

    Public Sub New(ByVal tabPageControl As DeviceManagerTabControl)
        MyBase.New(tabPageControl)
    End Sub
    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Drivers (setup)"
        End Get
    End Property
    Public Overrides ReadOnly Property ItemWindow() As DeviceManagerTabControl.Window
        Get
            Return DeviceManagerTabControl.Window.DRVs_setup
        End Get
    End Property
End Class
End Namespace
