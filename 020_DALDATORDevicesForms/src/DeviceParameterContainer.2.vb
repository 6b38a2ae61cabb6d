' Presents the parameters supported by a device's presented source object in a container host
' whose elements are built from a device presentation tool template. Each constructor hands the
' device and/or template to the base class, and the ctr override installs a
' DeviceParameterParametrizingComboBoxV1 as the element template. Callers test
' CanPresentParameters before reading PresentedParameters, which reaches through Presentation to
' its source object.
Namespace DALDATOR.Devices.Forms
<System.Diagnostics.DebuggerDisplay("{ToString}")> _
<System.Drawing.ToolboxBitmap(GetType(Panel))> _
<System.ComponentModel.ToolboxItem(True)> _
Public Class DeviceParameterContainer
    Inherits DALDATOR.Devices.Forms.DeviceContainerHost

    ''' <summary>
    ''' The parameterless constructor lets the toolbox and designer create the control.
    ''' </summary>
    Public Sub New()
    End Sub
    Public Sub New(ByVal py As Py)
        ' With only a device, elements are built from a new DeviceParameterComboBoxV2 template.
        MyBase.new(py, New Devices.Forms.DeviceParameterComboBoxV2)
    End Sub
    Public Sub New(ByVal elementtemplate As DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool)
        MyBase.new(elementtemplate)
    End Sub
    Public Sub New(ByVal py As Py, ByVal elementtemplate As DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool)
        MyBase.new(py, elementtemplate)
    End Sub

    Protected Overrides Sub ctr()
        MyBase.ctr()
        ' Sets the default element template after the base setup.
        Me.DeviceParameterElementTemplate = New DeviceParameterParametrizingComboBoxV1
    End Sub
    Protected Overrides Sub _presentation_SourceObjectRaisingEvent_handler(ByVal e As RaiseEventArgs)

        ' Only the two settings events are screened by Helper_eValidForChangedSettings; other
        ' event names are ignored here.
        Select Case e.EventName
            Case DALDATOR.Enums.EventName.SettingsChanged, _
                 DALDATOR.Enums.EventName.SettingsLoadingComplete
                If Me.Presentation.Helper_eValidForChangedSettings(e) = False Then Exit Sub
        End Select

    End Sub


    ''' <summary>
    ''' Check this before reading PresentedParameters.
    ''' </summary>
    Public Overrides ReadOnly Property CanPresentParameters() As Boolean
        <System.Diagnostics.DebuggerNonUserCode()> _
        Get
            ' Both links are checked because PresentedParameters dereferences Presentation and
            ' then PresentedSourceObject.
            If Me.Presentation Is Nothing Then Return False
            If Me.Presentation.PresentedSourceObject Is Nothing Then Return False
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Reads SupportedParameters from the presented source object without filtering.
    ''' </summary>
    Public Overrides ReadOnly Property PresentedParameters() As ParameterHeader()
        <System.Diagnostics.DebuggerNonUserCode()> _
        Get
            ' Throws NullReferenceException when Presentation or its source object is Nothing.
            Return Me.Presentation.PresentedSourceObject.SupportedParameters
        End Get
    End Property

End Class
End Namespace
