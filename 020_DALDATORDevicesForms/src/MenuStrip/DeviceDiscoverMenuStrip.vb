' Defines the discover submenu entries: several Boolean options and two commands. Each option
' overrides SettingValue to read and write one flag, in either
' MySettings.DllFormSettings.DiscoverSettings or MySettings.DllApiSettings, and supplies its
' caption through MyText. The run command starts a discovery on the owning presentation tool, and
' the cancel command stops one. The two are never enabled together: the base disables items while
' a discovery runs, and the cancel entry is enabled only then.
Imports DALDATOR.Devices.Forms.Settings
Imports System.ComponentModel

Namespace DALDATOR.Devices.Forms.MenuStrip

    ''' <summary>
    ''' The discover sub menu entry of the DeviceListContext
    ''' </summary>
    ''' <remarks></remarks>
    <ToolboxItem(False)>
    Public Class DeviceDiscoverMenuStripItem7Bits
        Inherits DeviceDiscoverMenuStripItemBooleanSetting
        Public Sub New(parent As Control)
            MyBase.New(parent)
        End Sub

        ''' <summary>
        ''' The getter returns the flag boxed as Object. The setter converts with CBool, so any
        ''' value CBool accepts is stored, and a value it cannot convert raises an exception.
        ''' </summary>
        Public Overrides Property SettingValue As Object
            Get
                Return MySettings.DllFormSettings.DiscoverSettings.b7Bits
            End Get
            Set(value As Object)
                MySettings.DllFormSettings.DiscoverSettings.b7Bits = CBool(value)
            End Set
        End Property


        Public Overrides ReadOnly Property MyText As String
            Get
                Return "Use 7 data Bit for communication"
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The discover sub menu entry of the DeviceListContext
    ''' </summary>
    ''' <remarks></remarks>
    <ToolboxItem(False)>
    Public Class DeviceDiscoverMenuStripItemRefreshSensorCount
        Inherits DeviceDiscoverMenuStripItemBooleanSetting
        Public Sub New(parent As Control)
            MyBase.New(parent)
        End Sub

        Public Overrides Property SettingValue As Object
            Get
                Return MySettings.DllFormSettings.DiscoverSettings.bRefreshSensorCount
            End Get
            Set(value As Object)
                MySettings.DllFormSettings.DiscoverSettings.bRefreshSensorCount = CBool(value)
            End Set
        End Property


        Public Overrides ReadOnly Property MyText As String
            Get
                Return "Refresh sensor count"
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The discover sub menu entry of the DeviceListContext
    ''' </summary>
    ''' <remarks></remarks>
    <ToolboxItem(False)>
    Public Class DeviceDiscoverMenuStripItemKeepPortOpened
        Inherits DeviceDiscoverMenuStripItemBooleanSetting
        Public Sub New(parent As Control)
            MyBase.New(parent)
        End Sub

        Public Overrides Property SettingValue As Object
            Get
                Return MySettings.DllFormSettings.DiscoverSettings.bKeepPortOpened
            End Get
            Set(value As Object)
                MySettings.DllFormSettings.DiscoverSettings.bKeepPortOpened = CBool(value)
            End Set
        End Property


        Public Overrides ReadOnly Property MyText As String
            Get
                ' The caption is the field name exactly as it stands.
                Return "bKeepPortOpened"
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The discover sub menu entry of the DeviceListContext
    ''' </summary>
    ''' <remarks></remarks>
    <ToolboxItem(False)>
    Public Class DeviceDiscoverMenuStripItemMenuStripVisible
        Inherits DeviceDiscoverMenuStripItemBooleanSetting
        Public Sub New(parent As Control)
            MyBase.New(parent)
        End Sub

        Public Overrides Property SettingValue As Object
            Get
                Return MySettings.DllFormSettings.DiscoverSettings.bMenuStripVisible
            End Get
            Set(value As Object)
                MySettings.DllFormSettings.DiscoverSettings.bMenuStripVisible = CBool(value)
            End Set
        End Property


        Public Overrides ReadOnly Property MyText As String
            Get
                ' The caption is the field name exactly as it stands.
                Return "bMenuStripVisible"
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The discover sub menu entry of the DeviceListContext
    ''' </summary>
    ''' <remarks></remarks>
    <ToolboxItem(False)>
    Public Class DeviceDiscoverMenuStripItemDiscover3partEnabled
        Inherits DeviceDiscoverMenuStripItemBooleanSetting
        Public Sub New(parent As Control)

            MyBase.New(parent)

        End Sub


        ''' <summary>
        ''' Writes the same DllApiSettings property as the MySettings third-party entry, so both
        ''' menus agree after their next refresh.
        ''' </summary>
        Public Overrides Property SettingValue As Object
            Get
                Return MySettings.DllApiSettings.Discover3partEnabled
            End Get
            Set(value As Object)
                MySettings.DllApiSettings.Discover3partEnabled = CBool(value)
            End Set
        End Property


        Public Overrides ReadOnly Property MyText As String
            Get
                Return "Discover 3rd party"
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The discover sub menu entry of the DeviceListContext
    ''' </summary>
    ''' <remarks></remarks>
    <ToolboxItem(False)>
    Public Class DeviceDiscoverMenuStripItemDiscoverDaldatorEnabled
        Inherits DeviceDiscoverMenuStripItemBooleanSetting
        Public Sub New(parent As Control)


            MyBase.New(parent)

        End Sub


        ''' <summary>
        ''' Also bound to DllApiSettings, shared with the MySettings Daldator entry.
        ''' </summary>
        Public Overrides Property SettingValue As Object
            Get
                Return MySettings.DllApiSettings.DiscoverDaldatorEnabled
            End Get
            Set(value As Object)
                MySettings.DllApiSettings.DiscoverDaldatorEnabled = CBool(value)
            End Set
        End Property

        Public Overrides ReadOnly Property MyText As String
            Get
                Return "Discover DALDATOR devices"
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The discover sub menu entry of the DeviceListContext
    ''' </summary>
    ''' <remarks></remarks>
    <ToolboxItem(False)>
    Public Class DeviceDiscoverMenuStripItemDiscoverRun
        Inherits DeviceDiscoverMenuStripItem
        Public Sub New(parent As Control)
            MyBase.New(parent)
        End Sub
        Public Overrides Sub RunFunction()
            ' The DirectCast relies on IsEnabled having confirmed that the parent is an
            ' IDevicePresentationTool, because WinForms raises no Click for a disabled item.
            ' _presentation was taken from that same parent in the base constructor, and its
            ' ToolDiscoverSettings are passed as the discover options.
            Settings.DevicePresentationSettings.DiscoverEx(DirectCast(Me.ParentPresentationTool, Interfaces.IDevicePresentationTool), _presentation.ToolDiscoverSettings)

        End Sub
        ''' <summary>
        ''' The checks run in order and stop at the first failure. First come the base conditions
        ''' (no discover, file-load or Pyr run in progress), then a presentation-tool parent, then a
        ''' presented object. Example: a tool whose PresentedObject is Nothing shows this entry
        ''' greyed out.
        ''' </summary>
        Public Overrides ReadOnly Property IsEnabled As Boolean
            Get
                If Not MyBase.IsEnabled Then Return False
                If Not TypeOf Me.ParentPresentationTool Is Interfaces.IDevicePresentationTool Then Return False
                If DirectCast(Me.ParentPresentationTool, Interfaces.IDevicePresentationTool).PresentedObject Is Nothing Then Return False
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property IsChecked As Boolean
            Get
                ' A command that is never shown as checked.
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property MyText As String
            Get
                Return "Discover ..."
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The discover sub menu entry of the DeviceListContext
    ''' </summary>
    ''' <remarks></remarks>
    <ToolboxItem(False)>
    Public Class DeviceDiscoverMenuStripItemDiscoverCancel
        Inherits DeviceDiscoverMenuStripItem
        Public Sub New(parent As Control)


            MyBase.New(parent)

        End Sub
        Public Overrides Sub RunFunction()
            ' Cancels through the same presentation object whose DiscoverRunning flag controls
            ' whether this entry is enabled.
            _presentation.CancelDisocver()

        End Sub

        Public Overrides ReadOnly Property IsChecked As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Replaces the base rule rather than extending it. The base returns False while a
        ''' discovery runs, which is exactly when this entry must be clickable. File-load and Pyr
        ''' runs play no part here.
        ''' </summary>
        Public Overrides ReadOnly Property IsEnabled As Boolean
            Get

                Return _presentation.DiscoverRunning

            End Get
        End Property

        Public Overrides ReadOnly Property MyText As String
            Get
                Return "Cancel discover"
            End Get
        End Property
    End Class

End Namespace
