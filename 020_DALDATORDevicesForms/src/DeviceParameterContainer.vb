Imports DALDATOR.Devices.Forms.Interfaces

Namespace DALDATOR.Devices.Forms
''' <summary>
''' A panel which contains a list of this parameters PresentedSourceElements.
''' </summary>
''' <remarks></remarks>
<System.ComponentModel.ToolboxItem(True)> _
<System.Diagnostics.DebuggerDisplay("{ToString}")> _
<System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.Panel))> _
Public Class DeviceParameterContainer
    Inherits DeviceContainerHost

    ''' <summary>
    ''' Init without Py.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Init with template DeviceParameterComboBoxV2.
    ''' </summary>
    ''' <param name="py"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal py As Py)
        MyBase.New(py, New DeviceParameterComboBoxV2)
    End Sub
    ''' <summary>
    ''' Init with template.
    ''' </summary>
    ''' <param name="elementtemplate"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal elementtemplate As IDevicePresentationTool)
        MyBase.New(elementtemplate)
    End Sub
    ''' <summary>
    ''' Init with template.
    ''' </summary>
    ''' <param name="elementtemplate"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal py As Py, ByVal elementtemplate As IDevicePresentationTool)
        MyBase.New(py, elementtemplate)
    End Sub


    ''' <summary>
    ''' Creating the default Parameter element template.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub ctr()
        MyBase.ctr()
        ' Whenever ctr runs, the element template is replaced with
        ' DeviceParameterParametrizingComboBoxV1 after the base setup.
        Me.DeviceParameterElementTemplate = New DeviceParameterParametrizingComboBoxV1()
    End Sub

    ''' <summary>
    ''' Im allen verfügbaren Containern ausser Tab werden aktualisierte Daten nicht verwendet
    ''' und keine Objecte entfernt.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub _presentation_SourceObjectRaisingEvent_handler(ByVal e As RaiseEventArgs)
        ' These three events all go to the same helper. Every other event name is ignored by this
        ' container.
        Select Case e.EventName
            Case Enums.EventName.REMOVED, _
                 Enums.EventName.ACTUALIZED, _
                 Enums.EventName.VALIDFORCHANGEDSETTINGS
                Presentation.Helper_eValidForChangedSettings(e)
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' PresentedSourceObject is not Nothing, so at least one parameter is presented.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property CanPresentParameters() As Boolean
        Get
            ' False when either the presentation or its source object is missing;
            ' PresentedParameters needs both.
            If Me.Presentation Is Nothing Then
                Return False
            ElseIf Me.Presentation.PresentedSourceObject Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the Parameters of the Presentation.PresentedSourceObject.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property PresentedParameters() As ParameterHeader()
        Get
            ' This assumes CanPresentParameters is True. Without a Presentation or source object
            ' it throws NullReferenceException.
            Return Me.Presentation.PresentedSourceObject.SupportedParameters
        End Get
    End Property

End Class
End Namespace
