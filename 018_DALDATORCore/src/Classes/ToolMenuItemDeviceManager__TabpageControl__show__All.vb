' Menu item whose window is Window.All. Because it inherits the toggle base, a click sets
' ShownWindows to exactly All, and the check mark shows only while ShownWindows equals All.
Imports DALDATOR.Core.INTERFACEs
Imports System.Windows.Forms
Imports DALDATOR.Core.Enums

Namespace Classes
Public Class ToolMenuItemDeviceManager__TabpageControl__show__All
    Inherits ToolMenuItemDeviceManager__TabpageControl__toggel__core

    Public Sub New(ByVal tabPageControl As DeviceManagerTabControl)
        MyBase.New(tabPageControl)
    End Sub
    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Show all"
        End Get
    End Property
    Public Overrides ReadOnly Property ItemWindow() As DeviceManagerTabControl.Window
        Get
            Return DeviceManagerTabControl.Window.All
        End Get
    End Property
End Class
End Namespace
