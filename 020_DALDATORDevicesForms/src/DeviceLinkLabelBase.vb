' An abstract WinForms link label that hands its device presentation state to a DevicePresentation
' it creates in its constructor. Settings and PresentedObject are read from and written to that
' presentation. A write raises the label's own change event only when a presentation exists and a
' different instance is assigned. Events from the presentation are relayed through WithEvents
' handlers with the label as sender. Design-mode questions are answered by the presentation, given
' the base DesignMode flag.
Imports System.ComponentModel

Namespace DALDATOR.Devices.Forms
''' <summary>
''' Base for link label with device presentation 
''' </summary>
<System.Drawing.ToolboxBitmap(GetType(LinkLabel))>
<DebuggerDisplay("{ToString}")>
Public MustInherit Class DeviceLinkLabelBase
    Inherits System.Windows.Forms.LinkLabel
    Implements Interfaces.IDeviceDesignModeProperty
    Implements Interfaces.IDevicePresentationTool
    Implements Interfaces.IDevicePresentationToolSettings(Of Settings.DevicePresentationSettings)

    ''' <summary>
    ''' Returns the label itself; derived classes may override it to return a different control.
    ''' </summary>
    <DebuggerNonUserCode()>
    Protected Overridable ReadOnly Property ToControl As Control
        Get
            Return Me
        End Get
    End Property


    <DebuggerNonUserCode()>
    Private ReadOnly Property _DesignMode As Boolean Implements Interfaces.IDeviceDesignModeProperty.DesignMode
        Get
            ' Requires Presentation to be set, because there is no null check here. The
            ' parameterless DesignMode asks the presentation's parent, this label, again.
            Return Presentation(MyBase.DesignMode)
        End Get
    End Property

    <DebuggerNonUserCode()>
    Public Overridable ReadOnly Property DiscoverSettings As Settings.DevicePresentationSettings
        Get
            ' Simply forwards to Settings, so it is Nothing whenever Presentation is Nothing.
            Return Settings
        End Get
    End Property

    <Browsable(False)>
    <DebuggerNonUserCode()>
    Public Overridable Property Settings As Settings.DevicePresentationSettings Implements Interfaces.IDevicePresentationToolSettings(Of Settings.DevicePresentationSettings).Settings
        Get
            ' The null-conditional read yields Nothing when no presentation is attached.
            Return Presentation?.ToolSettings
        End Get
        Set(value As Settings.DevicePresentationSettings)
            ' With no presentation the assigned value is silently dropped. The comparison is by
            ' reference, so assigning the same instance again raises no
            ' PresentationSettingsChanged.
            If Presentation IsNot Nothing AndAlso Presentation.ToolSettings IsNot value Then
                Presentation.ToolSettings = value
                Me.RaisePresentationSettingsChanged()
            End If

        End Set
    End Property

    ''' <summary>
    ''' device presentation extensions 
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overridable Property Presentation As DevicePresentation Implements Interfaces.IDevicePresentationTool.Presentation
        <DebuggerNonUserCode()>
        Get
            Return _presentation
        End Get
        Set(value As DevicePresentation)
            ' Reference check: reassigning the current presentation does nothing and raises
            ' nothing.
            If _presentation IsNot value Then
                ' Assigning the WithEvents field detaches the handlers from the old presentation
                ' and attaches them to the new one.
                _presentation = value
                ' The new presentation raises its own change first, then the label raises its own.
                ' Setting Nothing still raises the label's PresentationChanged.
                If _presentation IsNot Nothing Then Presentation.RaisePresentationChanged()
                Me.RaisePresentationChanged()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Friend code assigning this field directly skips the setter, so neither change event is
    ''' raised.
    ''' </summary>
    Friend WithEvents _presentation As DevicePresentation

    ''' <summary>
    ''' implement presentation property 
    ''' </summary>
    Public Overridable Property PresentedObject As Object Implements Interfaces.IDevicePresentationTool.PresentedObject
        <DebuggerNonUserCode()>
        Get
            Return If(Presentation IsNot Nothing, Presentation.PresentedObject, Nothing)
        End Get
        Set(value As Object)
            ' Same rules as the Settings setter: ignored without a presentation, and unchanged
            ' references raise nothing.
            If Presentation IsNot Nothing AndAlso Presentation.PresentedObject IsNot value Then
                Presentation.PresentedObject = value
                RaisePresentedObjectChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' hide usual control visible property 
    ''' </summary>
    <Browsable(False)>
    <EditorBrowsable(EditorBrowsableState.Never)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Visible As Boolean
        <DebuggerNonUserCode()>
        Get
            ' Pass-through to the base; the shadowing only hides the property from the designer,
            ' the editor and serialization.
            Return MyBase.Visible
        End Get
        Set(value As Boolean)
            MyBase.Visible = value
        End Set
    End Property


#Region "Events"

    ''' <summary>
    ''' Relays the presentation's source-object event, replacing the sender with this label.
    ''' </summary>
    Protected Overridable Sub _presentation__sourceobjectraisingEvent(e As RaiseEventArgs) Handles _presentation.__sourceobjectraisingEvent
        RaiseEvent PresentationSourceObjectRaiseEvent(Me, e)
    End Sub
    Public Event PresentationSourceObjectRaiseEvent As Interfaces.IDevicePresentationTool.PresentationSourceObjectRaiseEventEventHandler Implements Interfaces.IDevicePresentationTool.PresentationSourceObjectRaiseEvent

    Public Overridable Sub RaisePresentationChanged()
        RaiseEvent PresentationChanged(Me, EventArgs.Empty)
    End Sub
    Public Event PresentationChanged As Interfaces.IDevicePresentationTool.PresentationChangedEventHandler Implements Interfaces.IDevicePresentationTool.PresentationChanged

    Public Overridable Sub RaisePresentedObjectChanged()
        RaiseEvent PresentedObjectChanged(Me, EventArgs.Empty)
    End Sub
    Public Event PresentedObjectChanged As Interfaces.IDevicePresentationTool.PresentedObjectChangedEventHandler Implements Interfaces.IDevicePresentationTool.PresentedObjectChanged

    ''' <summary>
    ''' Fires when a single setting inside the settings object changes. PresentationSettingsChanged
    ''' fires only when the whole settings object is replaced.
    ''' </summary>
    Private Sub _presentation_ToolSettingChanged(sender As Object, e As Settings.DevicePresentationSettingChangedEventArgs) Handles _presentation.ToolSettingChanged
        RaisePresentationSettingChanged(e)
    End Sub

    Public Overridable Sub RaisePresentationSettingChanged(e As Settings.DevicePresentationSettingChangedEventArgs)
        RaiseEvent PresentationSettingChanged(Me, e)
    End Sub
    Public Event PresentationSettingChanged As Interfaces.IDevicePresentationTool.PresentationSettingChangedEventHandler Implements Interfaces.IDevicePresentationTool.PresentationSettingChanged

    Public Overridable Sub RaisePresentationSettingsChanged()
        RaiseEvent PresentationSettingsChanged(Me, EventArgs.Empty)
    End Sub
    Public Event PresentationSettingsChanged As Interfaces.IDevicePresentationTool.PresentationSettingsChangedEventHandler Implements Interfaces.IDevicePresentationTool.PresentationSettingsChanged

#End Region '"Events"

    Public Overrides Function ToString() As String
        ' Used by the DebuggerDisplay attribute, so the debugger shows the label text.
        Return String.Format("{0}", Text)
    End Function
    Sub New()
        ' Parameterless constructor; it chains with Nothing for py.
        Me.New(Nothing)
    End Sub


    Sub New(py As Py)
        ' Created first, because the DesignMode checks here and in _DesignMode go through
        ' Presentation. Assigning it through the property also raises PresentationChanged during
        ' construction.
        Presentation = New DevicePresentation(Me, py, Nothing)

        AutoSize = True

        ' Outside design mode the label starts with empty text; in design mode the existing text
        ' is kept.
        If Not Presentation.DesignMode Then
            Text = ""
        End If
    End Sub

End Class
End Namespace
