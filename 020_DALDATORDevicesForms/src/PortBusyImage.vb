' Shows which serial ports of the configured port type are in use, as a PictureBox that stacks one
' "on" or "off" bitmap per available port, one row per port. It connects to a DevicePresentation
' through the WithEvents field, and the Handles clauses forward that object's events as this
' control's own events. When the presentation reports a port blocked or released, only the stored
' arguments and a flag change. A timer then repaints the control when the flag differs from the
' last painted state, so events never paint directly. OnPaint matches each available port against
' the presented devices' port names to choose the bitmap.
Imports System.ComponentModel.Design
Imports System.Drawing
Imports System.Drawing.Design
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Resources
Imports DALDATOR.Devices.Forms.Interfaces
Imports DALDATOR.Devices.Forms.Settings
Imports DALDATOR.Devices.Forms.Enums
Imports System.Drawing.Drawing2D

Namespace DALDATOR.Devices.Forms
''' <summary>
''' Klasa obrázku s daty o obsazení COM portů
''' </summary>
<ToolboxBitmap(GetType(PictureBox))> _
Public Class PortBusyImage
    Inherits PictureBox
    Implements IDeviceDesignModeProperty, IDevicePresentationTool, IDevicePresentationToolSettings(Of DevicePresentationSettings)

#Region " Interface "

#Region " IDevicePresentationToolBase "
    ''' <summary>
    ''' Gives the instance to callers as a plain Control.
    ''' </summary>
    Protected Overridable ReadOnly Property ToControl As Control
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Makes the protected Component.DesignMode value public through the interface.
    ''' </summary>
    ReadOnly Property DesignMode As Boolean Implements IDeviceDesignModeProperty.DesignMode
        Get
            Return MyBase.DesignMode()
        End Get
    End Property
#End Region

#Region " IDevicePresentationToolSettingsBase "
    ''' <summary>
    ''' Returns the same value as Settings, so derived classes can change the discovered settings
    ''' without changing the Settings property itself.
    ''' </summary>
    Overridable ReadOnly Property DiscoverSettings As DevicePresentationSettings
        Get
            Return Settings
        End Get
    End Property
#End Region

#Region " IDevicePresentationToolSettings "
    Overridable Property Settings As DevicePresentationSettings Implements IDevicePresentationToolSettings(Of DevicePresentationSettings).Settings
        Get
            ' Gives Nothing when no presentation is attached, or when its ToolSettings holds some
            ' other settings type, so callers must check for Nothing.
            If Presentation Is Nothing Then
                Return Nothing
            Else
                If Not TypeOf Presentation.ToolSettings Is DevicePresentationSettings Then
                    Return Nothing
                End If
                Return Presentation.ToolSettings
            End If
        End Get
        Set(value As DevicePresentationSettings)
            ' Without a presentation the assignment is dropped silently, and assigning the same
            ' instance raises no event.
            If Not Presentation Is Nothing AndAlso Presentation.ToolSettings IsNot value Then
                Presentation.ToolSettings = value
                RaisePresentationSettingsChanged()
            End If
        End Set
    End Property
#End Region

#Region " IDevicePresentationTool "
    ''' <summary>Prezentace návouje k zařízení</summary>
    ''' <remarks>Its neccessary use property to ensure the reference to the presentation settings 
    ''' insite object. Especialy on Loading move of form and reestablish reference
    ''' </remarks>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Overridable Property Presentation As DevicePresentation Implements IDevicePresentationTool.Presentation
        Get
            Return _presentation
        End Get
        Set(ByVal value As DevicePresentation)
            ' Only a new reference does anything: the new presentation raises its own changed
            ' event first, then this control raises PresentationChanged, which also happens when
            ' the value is set to Nothing.
            If _presentation IsNot value Then
                _presentation = value
                If _presentation IsNot Nothing Then
                    Presentation.RaisePresentationChanged()
                End If
                RaisePresentationChanged()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Writing this field directly rewires the Handles clauses below but skips both change events
    ''' raised by the Presentation setter.
    ''' </summary>
    Friend WithEvents _presentation As DevicePresentation
    ''' <summary>
    ''' Vrací prezentované zařízení
    ''' </summary>
    Overridable Property PresentedObject As Object Implements IDevicePresentationTool.PresentedObject
        Get
            ' Reads and writes go to the presentation, and a write with no presentation attached
            ' is ignored.
            If Presentation Is Nothing Then
                Return Nothing
            End If
            Return Presentation.PresentedObject
        End Get
        Set(value As Object)
            If Not Presentation Is Nothing Then
                If Presentation.PresentedObject IsNot value Then
                    Presentation.PresentedObject = value
                    RaisePresentedObjectChanged()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the designer and the property browser, and only passes the value to the base;
    ''' code that holds a PictureBox or Control reference uses the base property and never reaches
    ''' this one.
    ''' </summary>
    <Browsable(False)> _
    <EditorBrowsable(EditorBrowsableState.Never)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Visible As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(value As Boolean)
            MyBase.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Raises the presentation's source-object event again with this control as sender, so
    ''' subscribers see the tool and not the presentation.
    ''' </summary>
    Protected Overridable Sub _presentation__sourceobjectraisingEvent(e As RaiseEventArgs) Handles _presentation.__sourceobjectraisingEvent
        RaiseEvent _
            PresentationSourceObjectRaiseEvent(Me, e)
    End Sub

    Public Event PresentationSourceObjectRaiseEvent(sender As Object, e As RaiseEventArgs) Implements IDevicePresentationTool.PresentationSourceObjectRaiseEvent
    Public Overridable Sub RaisePresentationChanged()
        RaiseEvent PresentationChanged(Me, EventArgs.Empty)
    End Sub

    Public Event PresentationChanged(ByVal sender As Object, e As System.EventArgs) _
        Implements IDevicePresentationTool.PresentationChanged

    Public Overridable Sub RaisePresentedObjectChanged()
        RaiseEvent PresentedObjectChanged(Me, EventArgs.Empty)
    End Sub

    Public Event PresentedObjectChanged(sender As Object, e As System.EventArgs) _
        Implements IDevicePresentationTool.PresentedObjectChanged

#End Region

#Region " IDevicePresentationToolSettingsDesign "
    ''' <summary>
    ''' Passes each single-setting change from the presentation on to this control's subscribers,
    ''' keeping the same event arguments.
    ''' </summary>
    Private Sub _presentation_ToolSettingChanged(sender As Object, e As DevicePresentationSettingChangedEventArgs) Handles _presentation.ToolSettingChanged
        RaisePresentationSettingChanged(e)
    End Sub

    Public Overridable Sub RaisePresentationSettingChanged(e As DevicePresentationSettingChangedEventArgs)
        RaiseEvent PresentationSettingChanged(Me, e)
    End Sub

    Public Event PresentationSettingChanged(sender As Object, e As DevicePresentationSettingChangedEventArgs) _
        Implements IDevicePresentationTool.PresentationSettingChanged

    Public Overridable Sub RaisePresentationSettingsChanged()
        RaiseEvent PresentationSettingsChanged(Me, EventArgs.Empty)
    End Sub

    Public Event PresentationSettingsChanged(sender As Object, e As EventArgs) _
        Implements IDevicePresentationTool.PresentationSettingsChanged
#End Region

#End Region

    Protected Overridable Sub ctr()
    End Sub

    ''' <summary>
    ''' A blocked port stores its arguments for OnPaint. A release clears only the flag and keeps
    ''' the last arguments. Nothing is repainted here; the timer notices the change on its next
    ''' tick.
    ''' </summary>
    Protected Overridable Sub _presentation_SourceObjectRaisingEvent(e As RaiseEventArgs) Handles _presentation.SourceObjectRaisingEvent
        Select Case e.EventName
            Case EventName.PortBlocked
                _e = e.e
                _portblocked = True
            Case EventName.PortReleased
                _portblocked = False
        End Select
    End Sub
    Private _e As PortDataEventArgs
    Private _portblocked As Boolean
    ''' <summary>
    ''' The timer is stopped before the base disposal so that a later tick does not call Refresh on
    ''' a disposed control.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If _timer IsNot Nothing Then
            _timer.Enabled = False
        End If
        MyBase.Dispose(disposing)
    End Sub
    Private Sub _timer_Tick(sender As Object, e As EventArgs) Handles _timer.Tick
        ' The last painted state is kept as text, starting as False, and is compared with the
        ' current flag on each tick; Refresh runs only when the two differ, not on every tick.
        Static oldportblocked As String = False.ToString
        If oldportblocked <> _portblocked Then
            oldportblocked = _portblocked.ToString
            Me.Refresh()
        End If
    End Sub
    WithEvents _timer As System.Windows.Forms.Timer
    Protected Overrides Sub OnPaint(ByVal pe As System.Windows.Forms.PaintEventArgs)
        ' Copies the field once so the whole paint uses one set of event arguments, even if a new
        ' event replaces the field partway through.
        Dim e As PortDataEventArgs = _e
        If Not Presentation Is Nothing AndAlso Not e Is Nothing Then
            Dim usbdevs As Device()
            ' A device collection takes precedence over a single presented device, and with
            ' neither nothing is drawn in this branch.
            If Not Presentation.PresentedDeviceCollection Is Nothing Then
                usbdevs = Presentation.PresentedDeviceCollection.ToArray()
            ElseIf Not Presentation.PresentedDevice Is Nothing Then
                usbdevs = {Presentation.PresentedDevice}
            Else
                usbdevs = Nothing
            End If
            If Not usbdevs Is Nothing Then
                Dim r As Integer = 0
                ' For each port, look for a presented device whose configured port name matches;
                ' devport stays empty when none does.
                For Each portbusy As String In DALDATOR.MySettings.DllDeviceSettings.AvailablePorts(Settings.DiscPortType)
                    Dim devport As String = ""
                    For Each o As Device In usbdevs
                        If portbusy = o.Settings.PortName Then
                            devport = o.Settings.PortName
                            Exit For
                        End If
                    Next

                    'Jestli nedošlo k odpojení zařízení požádám o vykreslení na vnitřní zobrazovací objekt
                    DrawPortBusy(pe, e, portbusy, _portblocked AndAlso devport = e.PortData.PortName, _
                                 New Drawing.Rectangle(0, r * _on.Height + 0, _on.Width, _on.Height))
                    ' Rows stack downward by the height of the on bitmap. For example, with
                    ' available ports COM1, COM2 and COM3, a device on COM2 and a blocked event
                    ' for COM2, row 1 is drawn at y = _on.Height with the on image and the other
                    ' rows use the off image. A blocked event for COM3 with no device on COM3
                    ' still draws COM3 as off.
                    r += 1
                Next
            End If
        Else
            ' With no presentation or no busy event received yet, every port is drawn as free.
            ' Without settings there is no port type, so nothing is drawn here.
            Dim r As Integer = 0
            Dim s As DevicePresentationSettings = Settings
            If s IsNot Nothing Then
                For Each portbusy As String In DALDATOR.MySettings.DllDeviceSettings.AvailablePorts(s.DiscPortType)
                    'Mimo návrh vykresluju neobsazený port
                    DrawPortBusy(pe, Nothing, portbusy, False, _
                                 New Drawing.Rectangle(0, r * _on.Height + 0, _on.Width, _on.Height))
                    r += 1
                Next
            End If
        End If

        ' The base PictureBox paint runs last, so its own Image and any Paint handlers draw on top
        ' of the port rows.
        MyBase.OnPaint(pe)
    End Sub

    Protected _on As Bitmap
    Protected _of As Bitmap
    ''' <summary>
    ''' Draws the chosen bitmap at its own size at the top-left corner of rect. Derived classes can
    ''' override it to use the event data, the port name or the full rectangle.
    ''' </summary>
    Protected Overridable Sub DrawPortBusy(pe As PaintEventArgs, e As PortDataEventArgs, devport As String, blocked As Boolean, rect As Drawing.Rectangle)
        If blocked Then
            pe.Graphics.DrawImage(_on, rect.Location)
        Else
            pe.Graphics.DrawImage(_of, rect.Location)
        End If
    End Sub
End Class
End Namespace
