' Supplies the base class for every device menu entry. An entry takes its presentation and
' settings from the control it is created for, and UpdatePresentation sets Visible, Enabled,
' Checked and Text from the overridable IsVisible, IsEnabled, IsChecked and MyText members.
' Refreshes happen on construction, after each click, when a drop-down opens (recursively for
' nested items), and when the presentation or its settings raise events. Event-driven refreshes
' are marshalled onto the UI thread with Control.Invoke, and a click runs RunFunction, with any
' exception routed to DeviceCollection.HandleException.
Imports System.ComponentModel
Imports DALDATOR.Devices.Forms.Settings

Namespace DALDATOR.Devices.Forms.MenuStrip

    ''' <summary>
    ''' Base class for MenuItems
    ''' </summary>
    ''' <remarks></remarks>
    Public MustInherit Class DeviceToolStripMenuItemSettingType(Of T_ToolSettings)
        Inherits ToolStripMenuItem
        Implements IDeviceToolStripMenuItem


        ''' <summary>
        ''' These fields are WithEvents, so assigning a new object moves the handlers below to it,
        ''' and assigning Nothing detaches them.
        ''' </summary>
        Friend WithEvents _presentation As DevicePresentation
        Protected Friend WithEvents _discoversettings As DevicePresentationSettings

        Protected Friend WithEvents _parent As Control
        ''' <summary>
        ''' Filters presentation events before refreshing. With no owner, or inside a hidden device
        ''' context menu, nothing is shown, so nothing is refreshed. As a top-level item of a
        ''' MenuStrip the entry always refreshes, and inside another drop-down it never refreshes
        ''' from here.
        ''' </summary>
        Private Sub _presentation_SourceObjectRaisingEvent(ByVal e As RaiseEventArgs) Handles _presentation.SourceObjectRaisingEvent
            If Me.Parent Is Nothing Then Return
            If TypeOf Me.Parent Is DeviceContextMenuStrip Then
                If Not CType(Me.Parent, DeviceContextMenuStrip).Visible Then Return

            ElseIf TypeOf Me.Parent Is System.Windows.Forms.MenuStrip Then
                Dim cm = CType(Me.Parent, System.Windows.Forms.MenuStrip)
                If cm.Items.Contains(Me) Then
                    Me.InvokeUpdatePresentation()
                    Return
                End If

            ElseIf TypeOf Me.Parent Is ToolStripDropDownMenu Then
                ' ContextMenuStrip derives from ToolStripDropDownMenu, so context-menu owners are
                ' caught by the first branch and only other drop-downs reach this return.
                Return
            End If

            Select Case e.EventName
                ' Connection, removal and global-settings events are ignored here. Any other event
                ' name refreshes the item, which lets an open context menu follow its source.
                Case Enums.EventName.SourceRemoved, Enums.EventName.SourceRemovedFromList, Enums.EventName.SourceConnected,
                     Enums.EventName.SourceDisconnected,
                     Enums.EventName.GlobalInterfaceSettingsChanged, Enums.EventName.GlobalPresentationToolSettingsChanged,
                     Enums.EventName.GlobalDeviceSettingsChanged, Enums.EventName.GlobalFormSettingsChanged
                Case Else
                    Me.InvokeUpdatePresentation()

            End Select

        End Sub

        Public Overridable Sub AddSeparator()
            If _
                Me.DropDownItems.Count <> 0 AndAlso _
                Not TypeOf Me.DropDownItems(Me.DropDownItems.Count - 1) Is DeviceToolStripSeparator Then
                ' Passes Me, so the separator tracks this item's DropDownOpening event.
                Me.DropDownItems.Add(New DeviceToolStripSeparator(Me))
            End If
        End Sub

        Public Overridable Function AddMenuItem(item As ToolStripMenuItem) As ToolStripMenuItem
            Me.DropDownItems.Add(item)
            Return item
        End Function

        Protected Overrides Sub OnDropDownOpened(e As EventArgs)
            MyBase.OnDropDownOpened(e)
            ' Refreshes the whole subtree after the drop-down is shown.
            Me.ForceUpdateMyState(Me.DropDownItems)
        End Sub


        Friend Sub ForceUpdateMyState(collec As ToolStripItemCollection)
            For Each a As ToolStripItem In collec
                If TypeOf a Is IDeviceToolStripMenuItem Then
                    Dim mysitem = DirectCast(a, IDeviceToolStripMenuItem)
                    mysitem.UpdatePresentation()
                    Me.ForceUpdateMyState(mysitem.DropDownItems)
                End If
            Next

        End Sub

        Private Sub _presentation_SourceObjectRaisingEventCompleted(ByVal e As RaiseEventArgs) Handles _presentation.SourceObjectRaisingEventCompleted
            Select Case e.EventName
                Case DALDATOR.Devices.Enums.EventName.GeneralInterfaceCancelRun, DALDATOR.Devices.Enums.EventName.PyrSensorGlobalScanFullReset
                    Me.InvokeUpdatePresentation()
            End Select

        End Sub


        Private Sub _presentation_SettingsChanged(sender As Object, e As DevicePresentation.ToolSettingsChangedEventArgs) Handles _presentation.ToolSettingsChanged
            ' Replacing the settings object rebinds the SettingChanged handler through WithEvents,
            ' so later changes to the new settings refresh this item.
            _discoversettings = e.NewToolSettings
        End Sub
        Private Sub _discoversettings_SettingChanged(sender As Object, e As DevicePresentationSettingChangedEventArgs) Handles _discoversettings.SettingChanged
            Me.InvokeUpdatePresentation()
        End Sub

        Public ReadOnly Property ToolSettings As T_ToolSettings
            Get
                ' Going through CObj first lets the conversion to the generic type parameter
                ' compile. For DeviceToolStripMenuItem, T is DevicePresentationSettings, so the
                ' cast keeps the same object.
                Return CType(CObj(Me._discoversettings), T_ToolSettings)
            End Get
        End Property
        Sub New(parent As Control)

            _parent = parent
            ' When the parent is not an IDevicePresentationTool, both fields stay Nothing.
            ' IsVisible then returns False, so UpdatePresentation hides the item and never reads
            ' IsEnabled, IsChecked or MyText.
            If TypeOf parent Is Interfaces.IDevicePresentationTool Then
                _presentation = DirectCast(parent, Interfaces.IDevicePresentationTool).Presentation
                _discoversettings = _presentation.ToolDiscoverSettings
                _discoversettings = _presentation.ToolSettings
            End If
            ' This overridable call runs before any derived constructor body. Overrides of the
            ' members it reads must therefore not rely on fields that a subclass sets later.
            Me.UpdatePresentation()

        End Sub

        Public ReadOnly Property ParentPresentationTool As Control
            Get

                Return _parent
            End Get
        End Property


        Public Overridable ReadOnly Property IsVisible As Boolean
            Get
                If _discoversettings Is Nothing Then Return False
                If Not _discoversettings.bMenuStripVisible Then Return False
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Disabled while any discover, file-load or Pyr run is in progress. Subclasses either
        ''' extend this through MyBase.IsEnabled or replace it.
        ''' </summary>
        Public Overridable ReadOnly Property IsEnabled As Boolean
            Get
                If _presentation.DiscoverRunning Then Return False
                If _presentation.LoadFromFileRunning Then Return False
                If _presentation.PyrRunning Then Return False
                Return True
            End Get
        End Property

        Private Sub DeviceListSettingsMenutItemCommon_Click(sender As Object, e As EventArgs) Handles Me.Click
            Try
                Me.RunFunction()
            Catch ex As Exception
                DeviceCollection.HandleException(Me, ex)

            Finally
                ' The Finally block guarantees a refresh even when RunFunction throws, so the
                ' check mark shows the setting's actual state.
                Me.UpdatePresentation()

            End Try
        End Sub
        Friend Sub InvokeUpdatePresentation()
            If Me.Parent Is Nothing Then Return
            ' Control.Invoke needs a window handle, so events that arrive before the owner is
            ' shown are dropped. Invoke blocks the raising thread until the refresh finishes on
            ' the UI thread.
            If Not Me.Parent.IsHandleCreated Then Return
            Me.Parent.Invoke(New System.Threading.ThreadStart(AddressOf UpdatePresentation))
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            MyBase.Dispose(disposing)
            ' Clearing the WithEvents fields after the base dispose detaches the presentation and
            ' settings handlers, so the disposed item stops receiving events.
            _parent = Nothing
            _discoversettings = Nothing
            _presentation = Nothing
        End Sub
        ''' <summary>
        ''' Shadows only serves to implement the interface member; the property returns the base
        ''' collection unchanged.
        ''' </summary>
        Public Shadows ReadOnly Property DropDownItems As ToolStripItemCollection Implements IDeviceToolStripMenuItem.DropDownItems
            Get
                Return MyBase.DropDownItems
            End Get
        End Property
        Public Overridable Sub UpdatePresentation() Implements IDeviceToolStripMenuItem.UpdatePresentation
            ' Prevents two refreshes of the same item from interleaving.
            SyncLock Me

                Try
                    ' A hidden item keeps its previous Enabled, Checked and Text values. They are
                    ' reset on the next refresh that finds the item visible.
                    If Not Me.IsVisible Then
                        Me.Visible = False
                    Else
                        Me.Visible = True
                        Me.Enabled = Me.IsEnabled
                        Checked = IsChecked
                        Text = MyText
                    End If

                Catch ex As Exception
                    DeviceCollection.HandleException(Me, ex)
                End Try
            End SyncLock

        End Sub

        Public MustOverride Sub RunFunction()

        Public MustOverride ReadOnly Property MyText As String
        Public MustOverride ReadOnly Property IsChecked As Boolean
    End Class

    ''' <summary>
    ''' Base class for MenuItems
    ''' </summary>
    ''' <remarks></remarks>
    <ToolboxItem(False)>
    Public MustInherit Class DeviceToolStripMenuItem
        Inherits DeviceToolStripMenuItemSettingType(Of Settings.DevicePresentationSettings)

        Public Sub New(parent As Control)
            MyBase.New(parent)
        End Sub
    End Class


    ''' <summary>
    ''' The DeviceListContextMenuStrip is a ContextMenuStrip that can be connected with each context class. All modification of the default value must be done in OnOpening ! 
    ''' </summary>
    ''' <remarks></remarks>
    <ToolboxItem(False)>
    Public Class DeviceContextMenuStripHost
        Inherits DeviceContextMenuStrip
        ''' <summary>
        ''' Items appear in argument order, and with no arguments the menu is empty.
        ''' </summary>
        Public Sub New(ParamArray items As ToolStripMenuItem())

            For Each item In items
                Me.AddMenuItem(item)
            Next
        End Sub
    End Class

End Namespace
