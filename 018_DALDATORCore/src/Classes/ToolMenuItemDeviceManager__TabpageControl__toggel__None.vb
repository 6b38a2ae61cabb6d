' Item whose window is Window.None. Through the toggle base, a click sets ShownWindows to exactly
' None and hides every pane; the item is checked only while ShownWindows equals None.
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
Public Class ToolMenuItemDeviceManager__TabpageControl__toggel__None
    Inherits ToolMenuItemDeviceManager__TabpageControl__toggel__core

    Public Sub New(ByVal tabPageControl As DeviceManagerTabControl)
        MyBase.New(tabPageControl)
    End Sub
    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Hide all"
        End Get
    End Property
    Public Overrides ReadOnly Property ItemWindow() As DeviceManagerTabControl.Window
        Get
            Return DeviceManagerTabControl.Window.None
        End Get
    End Property
End Class
End Namespace
