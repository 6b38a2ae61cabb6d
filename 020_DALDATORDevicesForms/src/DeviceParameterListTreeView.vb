' Lists parameter headers for a device presentation: either the globally available headers or
' those supported by the presented source object, as chosen by the ShowOption of its
' DeviceParameterListSettings. The constructor creates the DevicePresentation that owns those
' settings, and that presentation's events drive the list. It rebuilds when the show option
' changes, or on LoadCompleted and PropertyChanged from the source object. The remaining members
' expose the presentation through the tool interfaces and re-raise its events with this control as
' sender.
Imports System.Windows.Forms
Imports DALDATOR.Framework.Core
Imports DALDATOR.Framework.Core.ReflectionsEx
Imports DALDATOR.Devices.Forms.Delegates
Imports DALDATOR.Devices.Forms.Interfaces
Imports DALDATOR.Devices.Forms.Settings

Namespace DALDATOR.Devices.Forms
<System.ComponentModel.TypeConverter(GetType(TreeView))> _
Public Class DeviceParameterListTreeView
    Inherits TreeView
    Implements IDeviceDesignModeProperty
    Implements IDevicePresentationTool
    Implements IDevicePresentationToolSettings(Of DeviceParameterListSettings)


#Region " Classes / Enums / Constants "

    ''' <summary>
    ''' Node bound to one parameter header; its text comes from the header's FullName when created
    ''' and whenever its UpdatePresentation is called.
    ''' </summary>
    Class TreeNodeEx
        Inherits Windows.Forms.TreeNode

        Private _pahd As ParameterHeader

        Sub New(ByVal pahd As ParameterHeader)
            _pahd = pahd
            UpdatePresentation()
        End Sub

        Sub UpdatePresentation()
            Text = _pahd.FullName
        End Sub

    End Class

#End Region

#Region " Constructors "

    Sub New()
        ' Assigned through the property, not the field, so the WithEvents handlers below attach
        ' and PresentationChanged is raised before the context menu is built around this control.
        Presentation = New DevicePresentation(Me, New DeviceParameterListSettings)
        ContextMenuStrip = New MenuStrip.DeviceParameterListMenuStripContext(Me)
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' One of two ToolSettingChanged handlers; this one rebuilds only when the show option changed,
    ''' since that option alone decides which headers UpdatePresentation lists.
    ''' </summary>
    Private Sub _presentation_ToolSettingChanged_2(ByVal sender As Object, ByVal e As Settings.DevicePresentationSettingChangedEventArgs) Handles _presentation.ToolSettingChanged
        If e.SettingName = SettingName.ParamListShowOption Then
            UpdatePresentation()
        End If
    End Sub

    ''' <summary>
    ''' Always answers visible, as the string that CStr(True) produces.
    ''' </summary>
    Private Sub _presentation_SetVisible(ByRef value As String, ByVal e As System.EventArgs) Handles _presentation.SetVisible
        value = CStr(True)
    End Sub

    Private Sub _presentation_SourceObjectRaisingEvent(ByVal e As DALDATOR.Devices.RaiseEventArgs) Handles _presentation.SourceObjectRaisingEvent
        ' Skips the rebuild when there is nothing to show. Only LoadCompleted and PropertyChanged from the
        ' source object rebuild the list.
        If Me.IsVisible = False Then Return

        Select Case e.EventName
            Case Enums.EventName.LoadCompleted, Enums.EventName.PropertyChanged
                Me.UpdatePresentation()
        End Select
    End Sub

    ''' <summary>
    ''' Rebuilds every node from scratch. Off the UI thread it re-enters itself through Invoke and
    ''' returns, so nodes are only touched on the control's thread. Clearing first leaves an empty
    ''' tree when nothing applies: with SupportedParameters and no presented source object, params
    ''' stays Nothing.
    ''' </summary>
    Overridable Sub UpdatePresentation()
        If Me.InvokeRequired Then
            Invoke(New Threading.ThreadStart(AddressOf UpdatePresentation))
            Return
        End If

        Nodes.Clear()

        Dim params As ParameterHeader() = Nothing
        Select Case _presentation.ToolSettings.To.ToDeviceParameterListSettings.ShowOption
            Case DeviceParameterListToolShowOption.AvailableParameters
                params = DALDATOR.MySettings.DllDeviceSettings.AvailableParameterHeaders
            Case DeviceParameterListToolShowOption.SupportedParameters
                If Presentation.PresentedSourceObject IsNot Nothing Then
                    params = Presentation.PresentedSourceObject.SupportedParameterHeaders
                End If
        End Select
        If params IsNot Nothing Then
            ' ToStringCommand is shared on ParameterHeader, so it is set only while the nodes are
            ' built and reset to Nothing afterwards.
            ParameterHeader.ToStringCommand = "ParameterName"
            For Each pahd As ParameterHeader In params
                Nodes.Add(New TreeNodeEx(pahd))
            Next
            ParameterHeader.ToStringCommand = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Not the control's visibility: tells whether the current show option has anything to list.
    ''' AvailableParameters gives True, SupportedParameters only with a presented source object, and
    ''' any other option or a missing presentation gives False.
    ''' </summary>
    ReadOnly Property IsVisible() As Boolean
        Get
            If Presentation IsNot Nothing Then
                Select Case Presentation.ToolSettings.To.ToDeviceParameterListSettings.ShowOption
                    Case DeviceParameterListToolShowOption.AvailableParameters
                        Return True
                    Case DeviceParameterListToolShowOption.SupportedParameters
                        If Presentation.PresentedSourceObject IsNot Nothing Then Return True
                End Select
            End If

            Return False
        End Get
    End Property

#End Region

#Region " IDevicePresentationTool "

    Protected Overridable ReadOnly Property ToControl() As Windows.Forms.Control
        Get
            Return Me
        End Get
    End Property

    ReadOnly Property DesignMode() As Boolean _
    Implements IDeviceDesignModeProperty.DesignMode
        Get
            ' Requires a Presentation. The base DesignMode is passed through Presentation's default property.
            Return Presentation(MyBase.DesignMode)
        End Get
    End Property

    Overridable ReadOnly Property DiscoverSettings As DevicePresentationSettings
        Get
            Return Settings
        End Get
    End Property

    ''' <summary>
    ''' Reads Nothing without a presentation or when its ToolSettings are of another type. Writes
    ''' are ignored without a presentation or when the same reference is assigned; otherwise
    ''' PresentationSettingsChanged fires for the replaced settings object.
    ''' </summary>
    Overridable Property Settings() As DeviceParameterListSettings _
    Implements IDevicePresentationToolSettings(Of DeviceParameterListSettings).Settings
        Get
            If Presentation Is Nothing Then
                Return Nothing
            ElseIf (TypeOf Presentation.ToolSettings Is DeviceParameterListSettings) = False Then
                Return Nothing
            Else
                Return CType(Presentation.ToolSettings, DeviceParameterListSettings)
            End If
        End Get
        Set(ByVal value As DeviceParameterListSettings)
            If Presentation Is Nothing = False Then
                If Presentation.ToolSettings Is value = False Then
                    Presentation.ToolSettings = value
                    RaisePresentationSettingsChanged()
                End If
            End If
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Overridable Property Presentation() As DevicePresentation _
Implements IDevicePresentationTool.Presentation
        Get
            Return _presentation
        End Get

        Set(ByVal value As DevicePresentation)
            ' Reference comparison keeps a repeated assignment from raising events. A new
            ' presentation is first told through its own RaisePresentationChanged, then this
            ' control raises PresentationChanged, also when set to Nothing.
            If _presentation Is value = False Then
                _presentation = value

                If _presentation Is Nothing = False Then
                    Presentation.RaisePresentationChanged()
                End If

                RaisePresentationChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Backing field for Presentation; the Handles clauses in this class follow whatever instance
    ''' it holds, so assigning another presentation moves every handler to it.
    ''' </summary>
    Friend WithEvents _presentation As DevicePresentation

    ''' <summary>
    ''' Delegates to the presentation; without one it reads Nothing and ignores writes, and
    ''' PresentedObjectChanged fires only when the reference changes.
    ''' </summary>
    Overridable Property PresentedObject() As Object _
    Implements IDevicePresentationTool.PresentedObject
        Get
            If Presentation IsNot Nothing Then
                Return Presentation.PresentedObject
            End If
            Return Nothing
        End Get
        Set(ByVal value As Object)
            If Presentation IsNot Nothing Then
                If Presentation.PresentedObject Is value = False Then
                    Presentation.PresentedObject = value
                    RaisePresentedObjectChanged()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Shadowed to hide it from the property grid, editor and designer serialization; it still
    ''' reads and writes the base visibility.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Shadows Property Visible() As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal value As Boolean)
            MyBase.Visible = value
        End Set
    End Property


    ''' <summary>
    ''' Forwards every source-object event unfiltered, unlike the handler above that rebuilds only
    ''' for two event names.
    ''' </summary>
    Protected Overridable Sub _presentation__sourceobjectraisingEvent(ByVal e As DALDATOR.Devices.RaiseEventArgs) Handles _presentation.__sourceobjectraisingEvent
        RaiseEvent PresentationSourceObjectRaiseEvent(Me, e)
    End Sub

    Event PresentationSourceObjectRaiseEvent(ByVal sender As Object, ByVal e As DALDATOR.Devices.RaiseEventArgs) _
    Implements IDevicePresentationTool.PresentationSourceObjectRaiseEvent

    Overridable Sub RaisePresentationChanged()
        RaiseEvent PresentationChanged(Me, EventArgs.Empty)
    End Sub

    Event PresentationChanged(ByVal sender As Object, ByVal e As EventArgs) _
    Implements IDevicePresentationTool.PresentationChanged

    Overridable Sub RaisePresentedObjectChanged()
        RaiseEvent PresentedObjectChanged(Me, EventArgs.Empty)
    End Sub

    Event PresentedObjectChanged(ByVal sender As Object, ByVal e As EventArgs) _
    Implements IDevicePresentationTool.PresentedObjectChanged

    ''' <summary>
    ''' Second ToolSettingChanged handler: re-raises each single-setting change to this control's
    ''' listeners, apart from the rebuild decision.
    ''' </summary>
    Private Sub _presentation_ToolSettingChanged(ByVal sender As Object, ByVal e As Settings.DevicePresentationSettingChangedEventArgs) Handles _presentation.ToolSettingChanged
        RaisePresentationSettingChanged(e)
    End Sub

    Overridable Sub RaisePresentationSettingChanged(ByVal e As Settings.DevicePresentationSettingChangedEventArgs)
        RaiseEvent PresentationSettingChanged(Me, e)
    End Sub

    Event PresentationSettingChanged(ByVal sender As Object, ByVal e As Settings.DevicePresentationSettingChangedEventArgs) Implements IDevicePresentationTool.PresentationSettingChanged

    ''' <summary>
    ''' Reports that the whole settings object was replaced, as opposed to
    ''' PresentationSettingChanged for one setting.
    ''' </summary>
    Overridable Sub RaisePresentationSettingsChanged()
        RaiseEvent PresentationSettingsChanged(Me, EventArgs.Empty)
    End Sub

    Event PresentationSettingsChanged(ByVal sender As Object, ByVal e As EventArgs) Implements IDevicePresentationTool.PresentationSettingsChanged

#End Region

End Class
End Namespace
