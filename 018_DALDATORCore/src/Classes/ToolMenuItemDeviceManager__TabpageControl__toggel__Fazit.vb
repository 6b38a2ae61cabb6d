' Toggle item for the Fazit pane, labelled "Summary". A click adds Window.Fazit to ShownWindows
' when it is absent and removes it when present, and the check mark follows that flag.
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
Public Class ToolMenuItemDeviceManager__TabpageControl__toggel__Fazit
    Inherits ToolMenuItemDeviceManager__TabpageControl__toggel__core

    Public Sub New(ByVal tabPageControl As DeviceManagerTabControl)
        MyBase.New(tabPageControl)
    End Sub

    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Summary"
        End Get
    End Property
    Public Overrides ReadOnly Property ItemWindow() As DeviceManagerTabControl.Window
        Get
            Return DeviceManagerTabControl.Window.Fazit
        End Get
    End Property
End Class
End Namespace
