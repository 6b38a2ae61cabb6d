' A picture box that draws one row per available port and shows whether each port is held by the
' presented device or devices. Open and Close events from the presentation set the busy flag _bl
' and keep the last port arguments in _e. A timer compares _bl with the last painted state and
' repaints only when it changes. The control also implements the presentation-tool interfaces. It
' stores settings and the presented object on its presentation and passes the presentation's
' events on as its own.
Imports System.ComponentModel
Imports DALDATOR.APN

Namespace DALDATOR.Devices.Forms
<System.Drawing.ToolboxBitmap(GetType(PictureBox))> _
Partial Public Class PortBusyImage
    Inherits System.Windows.Forms.PictureBox
    Implements Interfaces.IDeviceDesignModeProperty, Interfaces.IDevicePresentationTool, Interfaces.IDevicePresentationToolSettings(Of Settings.DevicePresentationSettings)

    Protected Overridable ReadOnly Property ToControl() As Control Implements Interfaces.IDevicePresentationTool.ToControl
        Get
            Return Me
        End Get
    End Property

    Private ReadOnly Property IsDesignMode() As Boolean Implements Interfaces.IDeviceDesignModeProperty.DesignMode
        Get
            Return Presentation(Me.DesignMode)
        End Get
    End Property

    Public Overridable ReadOnly Property DiscoverSettings() As Settings.DevicePresentationSettings Implements Interfaces.IDevicePresentationToolSettings(Of Settings.DevicePresentationSettings).DiscoverSettings
        Get
            Return Settings
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when there is no presentation or when its ToolSettings is a different
    ''' settings type. The setter ignores a missing presentation and an unchanged instance.
    ''' Otherwise it stores the value and raises PresentationSettingsChanged.
    ''' </summary>
    Public Overridable Property Settings() As Settings.DevicePresentationSettings Implements Interfaces.IDevicePresentationToolSettings(Of Settings.DevicePresentationSettings).Settings
        Get
            If Presentation Is Nothing Then Return Nothing
            If TypeOf Presentation.ToolSettings IsNot Settings.DevicePresentationSettings Then Return Nothing
            Return Presentation.ToolSettings
        End Get
        Set(ByVal value As Settings.DevicePresentationSettings)
            If Presentation Is Nothing Then Exit Property
            If Presentation.ToolSettings Is value Then Exit Property
            Presentation.ToolSettings = value
            RaisePresentationSettingsChanged()
        End Set
    End Property

#Region " Presentation "
    ''' <summary>
    ''' Setting the same instance again does nothing. A new non-null presentation raises its own
    ''' change notification before this control raises PresentationChanged. Clearing it raises only
    ''' this control's event.
    ''' </summary>
    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden), _
     System.ComponentModel.Browsable(False)> _
    Public Overridable Property Presentation() As DevicePresentation Implements Interfaces.IDevicePresentationTool.Presentation
        Get
            Return _presentation
        End Get
        Set(ByVal value As DevicePresentation)
            If _presentation Is value Then Exit Property
            _presentation = value
            If _presentation Is Nothing Then
            Else
                Presentation.RaisePresentationChanged()
            End If
            RaisePresentationChanged()
        End Set
    End Property

    ''' <summary>
    ''' The value is stored on the presentation, not on this control, so without a presentation the
    ''' getter returns Nothing and the setter is ignored.
    ''' </summary>
    Public Overridable Property PresentedObject() As Object Implements Interfaces.IDevicePresentationTool.PresentedObject
        Get
            If Presentation Is Nothing Then Return Nothing
            Return Presentation.PresentedObject
        End Get
        Set(ByVal value As Object)
            If Presentation Is Nothing Then Exit Property
            If Presentation.PresentedObject Is value Then Exit Property
            Presentation.PresentedObject = value
            RaisePresentedObjectChanged()
        End Set
    End Property

    ''' <summary>
    ''' Hides Visible from the property grid, from editors and from designer serialization, while
    ''' still passing reads and writes to the base.
    ''' </summary>
    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Shadows Property Visible() As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal value As Boolean)
            MyBase.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Passes the presentation's raised events on unchanged, with this control as the sender.
    ''' </summary>
    Protected Overridable Sub _presentation__sourceobjectraisingEvent(ByVal e As RaiseEventArgs) Handles _presentation.__sourceobjectraisingEvent
        RaiseEvent PresentationSourceObjectRaiseEvent(Me, e)
    End Sub
    Public Event PresentationSourceObjectRaiseEvent(ByVal sender As Object, ByVal e As RaiseEventArgs) Implements Interfaces.IDevicePresentationTool.PresentationSourceObjectRaiseEvent
    Public Overridable Sub RaisePresentationChanged() Implements Interfaces.IDevicePresentationTool.RaisePresentationChanged
        RaiseEvent PresentationChanged(Me, EventArgs.Empty)
    End Sub
    Public Event PresentationChanged(ByVal sender As Object, ByVal e As EventArgs) Implements Interfaces.IDevicePresentationTool.PresentationChanged
    Public Overridable Sub RaisePresentedObjectChanged() Implements Interfaces.IDevicePresentationTool.RaisePresentedObjectChanged
        RaiseEvent PresentedObjectChanged(Me, EventArgs.Empty)
    End Sub
    Public Event PresentedObjectChanged(ByVal sender As Object, ByVal e As EventArgs) Implements Interfaces.IDevicePresentationTool.PresentedObjectChanged
    Private Sub _presentation_ToolSettingChanged(ByVal sender As Object, ByVal e As Settings.DevicePresentationSettingChangedEventArgs) Handles _presentation.ToolSettingChanged
        RaisePresentationSettingChanged(e)
    End Sub
    Public Overridable Sub RaisePresentationSettingChanged(ByVal e As Settings.DevicePresentationSettingChangedEventArgs) Implements Interfaces.IDevicePresentationTool.RaisePresentationSettingChanged
        RaiseEvent PresentationSettingChanged(Me, e)
    End Sub
    Public Event PresentationSettingChanged(ByVal sender As Object, ByVal e As Settings.DevicePresentationSettingChangedEventArgs) Implements Interfaces.IDevicePresentationTool.PresentationSettingChanged
    Public Overridable Sub RaisePresentationSettingsChanged() Implements Interfaces.IDevicePresentationTool.RaisePresentationSettingsChanged
        RaiseEvent PresentationSettingsChanged(Me, EventArgs.Empty)
    End Sub
    Public Event PresentationSettingsChanged(ByVal sender As Object, ByVal e As EventArgs) Implements Interfaces.IDevicePresentationTool.PresentationSettingsChanged
#End Region

#Region " Presentation Add-Ons "
    Protected Overridable Sub ctr()

    End Sub

    ''' <summary>
    ''' Open stores the port arguments and marks the port busy. Close clears only the flag, so _e
    ''' keeps the last opened port. Painting still uses that port but draws it idle.
    ''' </summary>
    Protected Overridable Sub _presentation_SourceObjectRaisingEvent(ByVal e As RaiseEventArgs) Handles _presentation.SourceObjectRaisingEvent
        Select Case e.EventName
            Case APN.Enums.EventName.Open
                Dim portArgs As PortDataEventArgs = DirectCast(e.e, PortDataEventArgs)
                _e = portArgs
                _bl = True
            Case APN.Enums.EventName.Close
                _bl = False
        End Select
    End Sub
#End Region

#Region " Timer "
    ''' <summary>
    ''' The timer is stopped before the base dispose so that Tick cannot refresh a control that is
    ''' being disposed.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        _timer.Enabled = False
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' The static string keeps the state that was last painted across ticks. For example, it starts
    ''' as "False"; after an Open sets _bl to True, the next tick stores "True" and repaints, and
    ''' later ticks exit until Close.
    ''' </summary>
    Private Sub _timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _timer.Tick
        Static cl As String = False.ToString
        If CBool(cl) = _bl Then Exit Sub
        cl = _bl.ToString
        Refresh()
    End Sub

#End Region

#Region " Paint "
#Region " General "
    ''' <summary>
    ''' Paints one row per available port of the settings' port type, stacked at multiples of _on's
    ''' height. Devices come from the collection if there is one, otherwise from the single device.
    ''' When there is no presentation or no Open has been seen, every row is drawn idle.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal pe As System.Windows.Forms.PaintEventArgs)
        Dim fch As PortDataEventArgs = _e
        If Presentation IsNot Nothing AndAlso fch IsNot Nothing Then
            Dim cm As Device()
            If Presentation.PresentedDeviceCollection IsNot Nothing Then
                cm = CType(Presentation.PresentedDeviceCollection, List(Of Device)).ToArray
            ElseIf Presentation.PresentedDevice IsNot Nothing Then
                cm = New Device() {Presentation.PresentedDevice}
            Else
                cm = Nothing
            End If
            If cm IsNot Nothing Then
                Dim row As Integer = 0
                For Each devp As String In MySettings.DllDeviceSettings.AvailablePorts(Settings.DiscPortType)
                    Dim devpm As String = ""
                    For Each dev As Device In cm
                        If devp = DirectCast(dev, Py).Settings.PortName Then
                            devpm = DirectCast(dev, Py).Settings.PortName
                            Exit For
                        End If
                    Next
                    ' A row is drawn busy only if the flag is set, a device uses this port, and
                    ' this port is the one from the last Open. For example, with ports A and B, a
                    ' device on B and an Open on B, row 1 at y = _on.Height is drawn busy.
                    DrawPortBusy(pe, fch, devp, _bl AndAlso devpm = fch.PortData.PortName, New Rectangle(0, row * _on.Height + 0, _on.Width, _on.Height))
                    row += 1
                Next
            End If
        Else
            ' Before any Open event, or without a presentation, every available port is drawn
            ' idle. Without settings there is no port type, so nothing is drawn here.
            Dim row As Integer = 0
            Dim s As Settings.DevicePresentationSettings = Settings
            If s IsNot Nothing Then
                For Each devp As String In MySettings.DllDeviceSettings.AvailablePorts(s.DiscPortType)
                    DrawPortBusy(pe, Nothing, devp, False, New Rectangle(0, row * _on.Height + 0, _on.Width, _on.Height))
                    row += 1
                Next
            End If
        End If
        MyBase.OnPaint(pe)
    End Sub

    ''' <summary>
    ''' Draws _on at the row's top-left corner when blocked, otherwise _of. The event arguments and
    ''' the port name are passed in but not used here.
    ''' </summary>
    Protected Overridable Sub DrawPortBusy(ByVal pe As System.Windows.Forms.PaintEventArgs, ByVal e As PortDataEventArgs, ByVal devport As String, ByVal blocked As Boolean, ByVal rect As Rectangle)
        If blocked Then
            pe.Graphics.DrawImage(_on, rect.Location)
        Else
            pe.Graphics.DrawImage(_of, rect.Location)
        End If
    End Sub
#End Region


#End Region

#Region " Variables "

#End Region
End Class
End Namespace
