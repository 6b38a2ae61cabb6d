' Builds the "Window" drop-down that controls which panes of a DeviceManagerTabControl are
' visible, and defines the toggle items for the setup and installed driver panes. The parent item
' only hosts sub-items: its own FunctionMethod does nothing, and it is always enabled and never
' checked. Each child reads and changes the tab control's ShownWindows flags through the shared
' toggle or show base classes.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums
Imports System.Windows.Forms
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.MyCore

Namespace Classes
Public Class ToolMenuItemDeviceManager__TabpageControl__menu
    Inherits ToolMenuItemDeviceManager__TabpageControl__core
    ''' <summary>
    ''' Every child gets the same tab control, so all of them act on one shared ShownWindows value.
    ''' The order of the Add calls is the order in the drop-down, and a separator keeps the setup
    ''' driver toggle apart from the three show items.
    ''' </summary>
    Public Sub New(ByVal tabPageControl As DeviceManagerTabControl)
        MyBase.New(tabPageControl)
        MyBase.DropDownItems.Add(New ToolMenuItemDeviceManager__TabpageControl__toggel__DRVs__setup(tabPageControl))
        MyBase.DropDownItems.Add(New ToolStripSeparator)
        MyBase.DropDownItems.Add(New ToolMenuItemDeviceManager__TabpageControl__show__Fazit(tabPageControl))
        MyBase.DropDownItems.Add(New ToolMenuItemDeviceManager__TabpageControl__show__DRVs__installed(tabPageControl))
        MyBase.DropDownItems.Add(New ToolMenuItemDeviceManager__TabpageControl__show__USBs(tabPageControl))
    End Sub
    Protected Overrides Sub OnLanguageChanged(ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs)
        Dim [Text] As String : [Text] = "Window"
        Dim ToolTipText As String = String.Empty
        If e.Language IsNot Nothing Then
        End If
        Me.Text = [Text]
        SetToolTipText(ToolTipText)
        MyBase.OnLanguageChanged(e)
    End Sub
    ''' <summary>
    ''' Returns False and changes nothing; the parent item exists only to hold its drop-down.
    ''' </summary>
    Public Overrides Function FunctionMethod() As Boolean
        Return False
    End Function
    Public Overrides ReadOnly Property FunctionEnabled() As Boolean
        Get
            Return True
        End Get
    End Property
    Public Overrides ReadOnly Property FunctionChecked() As Boolean
        Get
            Return False
        End Get
    End Property
End Class
Public Class ToolMenuItemDeviceManager__TabpageControl__toggel__DRVs__setup
    Inherits ToolMenuItemDeviceManager__TabpageControl__toggel__core

    Public Sub New(ByVal tabPageControl As DeviceManagerTabControl)
        MyBase.New(tabPageControl)
    End Sub

    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Drivers (Setup)"
        End Get
    End Property
    ''' <summary>
    ''' DRVs_setup is one flag of the Window set. The item is checked while that flag is among
    ''' ShownWindows, and a click adds or removes only that flag.
    ''' </summary>
    Public Overrides ReadOnly Property ItemWindow() As DeviceManagerTabControl.Window
        Get
            Return DeviceManagerTabControl.Window.DRVs_setup
        End Get
    End Property
End Class

Public Class ToolMenuItemDeviceManager__TabpageControl__toggel__DRVs__installed
    Inherits ToolMenuItemDeviceManager__TabpageControl__toggel__core

    Public Sub New(ByVal tabPageControl As DeviceManagerTabControl)
        MyBase.New(tabPageControl)
    End Sub

    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Drivers (installed)"
        End Get
    End Property
    Public Overrides ReadOnly Property ItemWindow() As DeviceManagerTabControl.Window
        Get
            Return DeviceManagerTabControl.Window.DRVs_installed
        End Get
    End Property
End Class
End Namespace
