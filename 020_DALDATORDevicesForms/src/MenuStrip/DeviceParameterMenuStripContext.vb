' Defines the context menus and menu items that act on device parameter settings and on a tab
' control of parameter pages. Each item reads and writes settings through ToolSettings or
' _presentation from the base type. It reports its text, enabled and checked state through
' overridable properties, and RunFunction performs the click. Toggle items derive from the Boolean
' base, so a click inverts BooleanValue; several items change only how BooleanValue maps to
' settings. The thresholds item inverts Masked, and the bulk items apply the flag to every
' sub-setting of the parent tool. The extension items refresh a connected source or dispose tab
' pages.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports DALDATOR.Framework.CarSystemControl
Imports DALDATOR.Framework.CarSystemControl.Forms
Imports DALDATOR.Framework.CarSystemControl.Forms.Extension

Namespace DALDATOR.Devices.Forms.MenuStrip
#Region "Context"
''' <summary>
''' Context menu for a single parameter; its constructor adds the thresholds toggle and keeps it in
''' a field through the value AddMenuItem returns.
''' </summary>
<ToolboxItem(False)>
Public Class DeviceParameterMenuStripContext
    Inherits DeviceContextMenuStrip


    Public ReadOnly DeviceParameterMenuStripItemPresentedParameterProperty As DeviceParameterMenuStripItemPresentedParameterProperty
    Public ReadOnly DeviceParameterMenuStripItemOnlyMeasurable As DeviceParameterMenuStripItemMasked

    Public ReadOnly DeviceParameterMenuStripItemShowPresentedInfo As DeviceParameterMenuStripItemShowPresentedInfo
    Public ReadOnly DeviceParameterMenuStripItemDisplayWithThreashold As DeviceParameterMenuStripItemDisplayWithThreashold

    Public Sub New(ByVal parent As Control)

        Me.DeviceParameterMenuStripItemDisplayWithThreashold = AddMenuItem(New DeviceParameterMenuStripItemDisplayWithThreashold(parent))


    End Sub

End Class
''' <summary>
''' Adds a DAQ toggle after the base constructor has added the thresholds item.
''' </summary>
<ToolboxItem(False)>
Public Class DeviceParameterMenuStripContextDAQ
    Inherits DeviceParameterMenuStripContext

    Public ReadOnly DeviceParameterMenuStripItemDAQ As DeviceParameterMenuStripItemDAQ

    Public Sub New(ByVal parent As Control)
        MyBase.New(parent)
        Me.DeviceParameterMenuStripItemDAQ = AddMenuItem(New DeviceParameterMenuStripItemDAQ(parent))
    End Sub
End Class

''' <summary>
''' Context menu for a parameter display holding the Standard Display toggle, which is bound to
''' Masked.
''' </summary>
<ToolboxItem(False)>
Public Class DeviceParameterMenuStripContextDisplay
    Inherits DeviceContextMenuStrip
    Public ReadOnly DeviceParameterMenuStripItemMasked As DeviceParameterMenuStripItemMasked

    Public Sub New(ByVal parent As Control)

        Me.DeviceParameterMenuStripItemMasked = AddMenuItem(New DeviceParameterMenuStripItemMasked(parent))

    End Sub


End Class
#End Region
#Region "Items"
''' <summary>
''' Common base that binds its items to DeviceParameterSettings.
''' </summary>
<ToolboxItem(False)>
Public MustInherit Class DeviceParameterMenuStripItem
    Inherits DeviceToolStripMenuItemSettingType(Of Settings.DeviceParameterSettings)


    Sub New(ByVal parent As Control)
        MyBase.New(parent)
    End Sub

End Class
''' <summary>
''' Submenu labelled "Discover" that only groups the DAQ and Standard Display toggles. Clicking it
''' does nothing, it is never checked, and it is enabled without consulting the base checks.
''' </summary>
<ToolboxItem(False)>
Public Class DeviceParameterMenuStripItems
    Inherits DeviceParameterMenuStripItem


    Public Sub New(ByVal parent As Control)
        MyBase.New(parent)

        Me.DropDownItems.Add(New DeviceParameterMenuStripItemDAQ(parent))
        Me.DropDownItems.Add(New DeviceParameterMenuStripItemMasked(parent))
    End Sub

    Public Overrides Sub RunFunction()
    End Sub

    Public Overrides ReadOnly Property IsChecked As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property IsEnabled As Boolean
        Get
            Return True
        End Get
    End Property
    Public Overrides ReadOnly Property MyText As String
        Get
            Return "Discover"
        End Get
    End Property

End Class

''' <summary>
''' Checked when the parameter's Masked flag is set; the inherited RunFunction flips Masked on each
''' click.
''' </summary>
<ToolboxItem(False)>
Public Class DeviceParameterMenuStripItemMasked
    Inherits DeviceMenuStripItemBoolean(Of Settings.DeviceParameterSettings)

    Sub New(ByVal parent As Control)
        MyBase.New(parent)
    End Sub

    Overrides Property BooleanValue As Boolean
        Get
            Return ToolSettings.Masked
        End Get
        Set(value As Boolean)
            ToolSettings.Masked = value

        End Set
    End Property
    Public Overrides ReadOnly Property MyText As String
        Get
            Return "Standard Display"
        End Get
    End Property
End Class

''' <summary>
''' Shows the same Masked flag inverted, so it is checked when Masked is False. Trace with Masked
''' True: BooleanValue reads False and RunFunction assigns True. The setter then writes Not True, so
''' Masked becomes False and the item shows as checked.
''' </summary>
<ToolboxItem(False)>
Public Class DeviceParameterMenuStripItemDisplayWithThreashold
    Inherits DeviceParameterMenuStripItemMasked


    Public Sub New(ByVal parent As Control)
        MyBase.New(parent)
    End Sub

    Overrides Property BooleanValue As Boolean
        Get
            Return Not MyBase.BooleanValue
        End Get
        Set(value As Boolean)

            MyBase.BooleanValue = Not value
        End Set
    End Property


    Public Overrides ReadOnly Property MyText As String
        Get
            Return "Thresholds"
        End Get
    End Property
End Class

''' <summary>
''' The label follows the inherited all-masked state: "Threshold (All)" when checked, otherwise
''' "Standard (All)".
''' </summary>
<ToolboxItem(False)>
Public Class DeviceParameterMenuStripItemDisplaysWithThreshold
    Inherits DeviceParameterMenuStripItemDisplaysMasked
    Public Sub New(ByVal parent As Control)
        MyBase.New(parent)
    End Sub

    Public Overrides ReadOnly Property MyText As String
        Get
            If Checked Then
                Return "Threshold (All)"
            Else
                Return "Standard (All)"
            End If
        End Get
    End Property
End Class
''' <summary>
''' Acts on every DeviceParameterSettings that Helper_GetSubSettings returns for the parent tool,
''' rather than on this item's own settings.
''' </summary>
<ToolboxItem(False)>
Public Class DeviceParameterMenuStripItemDisplaysMasked
    Inherits DeviceParameterMenuStripItemMasked


    Sub New(ByVal parent As Control)
        MyBase.New(parent)
    End Sub

    Public Overrides Sub UpdatePresentation()

        MyBase.UpdatePresentation()
    End Sub
    Public Overrides Sub RunFunction()

        MyBase.RunFunction()
    End Sub
    Public Overrides ReadOnly Property IsEnabled As Boolean
        Get
            If Not MyBase.IsEnabled Then Return False

            ' Disabled when the parent tool has no parameter sub-settings.
            Return _presentation.Helper_GetSubSettings(Of Settings.DeviceParameterSettings)(ParentPresentationTool).Length > 0
        End Get
    End Property
    ''' <summary>
    ''' Checked only when the list is non-empty and every entry is Masked. Example: three settings
    ''' with one unmasked give False, and an empty list also gives False.
    ''' </summary>
    Public Overrides ReadOnly Property IsChecked As Boolean
        Get

            If _presentation Is Nothing Then Return False
            Dim l As Settings.DeviceParameterSettings() = _presentation.Helper_GetSubSettings(Of Settings.DeviceParameterSettings)(ParentPresentationTool)
            If l.Length = 0 Then
                Return False

            Else
                For Each e As Settings.DeviceParameterSettings In l
                    If Not e.Masked Then Return False

                Next
                Return True
            End If

        End Get
    End Property
    ''' <summary>
    ''' The getter is the all-masked state, so a click masks every entry when any one is unmasked,
    ''' mixed lists included, and unmasks them only when all are masked.
    ''' </summary>
    Public Overrides Property BooleanValue As Boolean
        Get
            Return IsChecked
        End Get
        Set(value As Boolean)
            If _presentation IsNot Nothing Then
                For Each e As Settings.DeviceParameterSettings In _presentation.Helper_GetSubSettings(Of Settings.DeviceParameterSettings)(ParentPresentationTool)
                    e.Masked = value
                Next
            End If

        End Set
    End Property

    Public Overrides ReadOnly Property MyText As String
        Get
            ' The label depends on the control's Checked state, not on IsChecked.
            If Checked Then
                'Masked
                Return "Unmask (All)"
            Else
                Return "Mask (All)"
            End If
        End Get
    End Property

End Class

''' <summary>
''' Closes all parameter displays by calling DeselectParameters on the device collection; it never
''' shows a check.
''' </summary>
<ToolboxItem(False)>
Public Class DeviceParameterMenuStripItemDisplaysCloseAll
    Inherits DeviceParameterMenuStripItemMasked


    Sub New(ByVal parent As Control)
        MyBase.New(parent)
    End Sub

    Public Overrides Sub UpdatePresentation()

        MyBase.UpdatePresentation()
    End Sub

    Public Overrides ReadOnly Property IsEnabled As Boolean
        Get
            If Not MyBase.IsEnabled Then Return False
            ' Disabled while a deselect is running, so the item is not offered again until that
            ' run ends.
            If _presentation IsNot Nothing AndAlso _presentation.DeviceCollection IsNot Nothing AndAlso _presentation.DeviceCollection.DeselectParametersRunning Then Return False
            Return _presentation.Helper_GetSubSettings(Of Settings.DeviceParameterSettings)(ParentPresentationTool).Length > 0
        End Get
    End Property
    ''' <summary>
    ''' Does nothing when either the presentation or its device collection is missing.
    ''' </summary>
    Public Overrides Sub RunFunction()
        If _presentation IsNot Nothing AndAlso _presentation.DeviceCollection IsNot Nothing Then
            _presentation.DeviceCollection.DeselectParameters()
        End If

    End Sub
    Public Overrides ReadOnly Property IsChecked As Boolean
        Get

            Return False
        End Get
    End Property
    ''' <summary>
    ''' Fixed at False with an ignored setter; RunFunction is overridden, so the inherited toggle
    ''' never uses it.
    ''' </summary>
    Public Overrides Property BooleanValue As Boolean
        Get
            Return False
        End Get
        Set(value As Boolean)
        End Set
    End Property

    Public Overrides ReadOnly Property MyText As String
        Get
            Return "Close (All)"
        End Get
    End Property

End Class

''' <summary>
''' Toggle bound to the parameter's DAQ flag.
''' </summary>
<ToolboxItem(False)>
Public Class DeviceParameterMenuStripItemDAQ
    Inherits DeviceMenuStripItemBoolean(Of Settings.DeviceParameterSettings)

    Sub New(ByVal Parent As Control)
        MyBase.New(Parent)
    End Sub
    Overrides Property BooleanValue As Boolean
        Get
            Return ToolSettings.DAQ
        End Get
        Set(value As Boolean)
            ToolSettings.DAQ = value
        End Set
    End Property
    Public Overrides ReadOnly Property MyText As String
        Get
            Return "DAQ"
        End Get
    End Property
End Class
''' <summary>
''' Toggle bound to the parameter's ShowPresentedInfo flag.
''' </summary>
<ToolboxItem(False)>
Public Class DeviceParameterMenuStripItemShowPresentedInfo
    Inherits DeviceMenuStripItemBoolean(Of Settings.DeviceParameterSettings)

    Sub New(ByVal Parent As Control)
        MyBase.New(Parent)
    End Sub
    Overrides Property BooleanValue As Boolean
        Get
            Return ToolSettings.ShowPresentedInfo
        End Get
        Set(value As Boolean)
            ToolSettings.ShowPresentedInfo = value
        End Set
    End Property
    Public Overrides ReadOnly Property MyText As String
        Get
            Return "ShowPresentedInfo"
        End Get
    End Property
End Class
''' <summary>
''' Enum menu bound to PresentedParameterProperty, with one child per ParameterProperty value.
''' </summary>
<ToolboxItem(False)>
Public Class DeviceParameterMenuStripItemPresentedParameterProperty

    Inherits DeviceMenuStripItemEnum(Of Settings.DeviceParameterSettings, DALDATOR.API.Parameter.Parameter.ParameterProperty)

    Sub New(ByVal parent As Control)
        MyBase.New(parent, "PresentedParameterProperty")
    End Sub
End Class
#End Region
#Region "Extension"

''' <summary>
''' Asks the presented source object to queue presenting its supported parameters. The item is
''' enabled only when that source exists and reports IsConnected.
''' </summary>
<ToolboxItem(False)>
Public Class DeviceParameterMenuStripItemParametrizingRefresh
    Inherits DeviceToolStripMenuItemSettingType(Of Settings.DeviceParameterContainerSettings)

    Sub New(ByVal parent As Control)
        MyBase.New(parent)
    End Sub

    Public Overrides Sub RunFunction()
        _presentation.PresentedSourceObject.QueuePresentSupportedParameters()
    End Sub

    Public Overrides ReadOnly Property MyText As String
        Get
            Return "Refresh"
        End Get
    End Property

    Public Overrides ReadOnly Property IsChecked As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overrides ReadOnly Property IsEnabled As Boolean
        Get
            If Not MyBase.IsEnabled Then Return False
            ' Checks for a missing source first, so IsConnected is read only on an existing one.
            If _presentation.PresentedSourceObject Is Nothing Then Return False
            Return _presentation.PresentedSourceObject.IsConnected
        End Get
    End Property
End Class
''' <summary>
''' Disposes every tab page of the parent tool, which must be a TabControl.
''' </summary>
<ToolboxItem(False)>
Public Class DeviceParameterMenuStripItemParametrizingCloseAll
    Inherits DeviceToolStripMenuItemSettingType(Of Settings.DeviceParameterContainerSettings)

    Sub New(ByVal parent As Control)
        MyBase.New(parent)
    End Sub

    Public Overrides Sub RunFunction()
        For Each ts As System.Windows.Forms.TabPage In DirectCast(ParentPresentationTool, TabControl).TabPages
            ts.Dispose()
        Next
    End Sub

    Public Overrides ReadOnly Property MyText As String
        Get
            Return "Close"
        End Get
    End Property

    Public Overrides ReadOnly Property IsChecked As Boolean
        Get
            Return False
        End Get
    End Property
    Public ReadOnly Property ParentTabControl As TabControl

        Get
            ' Returns Nothing for any other kind of parent tool, and IsEnabled turns that into a
            ' disabled item.
            If TypeOf ParentPresentationTool Is TabControl Then Return DirectCast(ParentPresentationTool, System.Windows.Forms.TabControl)

            Return Nothing
        End Get
    End Property
    Public Overrides ReadOnly Property IsEnabled As Boolean
        Get
            If Not MyBase.IsEnabled Then Return False
            If ParentTabControl Is Nothing Then Return False

            Return True
        End Get
    End Property
End Class
''' <summary>
''' Disposes only the selected tab page of the parent TabControl.
''' </summary>
<ToolboxItem(False)>
Public Class DeviceParameterMenuStripItemParametrizingCloseThis
    Inherits DeviceParameterMenuStripItemParametrizingCloseAll

    Sub New(ByVal parent As Control)
        MyBase.New(parent)
    End Sub

    Public Overrides Sub RunFunction()
        ParentTabControl.SelectedTab.Dispose()
    End Sub

    Public Overrides ReadOnly Property MyText As String
        Get
            Return "Close (This)"
        End Get
    End Property

    Public Overrides ReadOnly Property IsChecked As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overrides ReadOnly Property IsEnabled As Boolean
        Get
            ' The base check has already confirmed that the TabControl exists, so SelectedTab is
            ' read only on a real control; with no tab selected, the item is disabled.
            If Not MyBase.IsEnabled Then Return False
            If ParentTabControl.SelectedTab Is Nothing Then Return False

            Return True
        End Get
    End Property

End Class
#End Region
End Namespace
