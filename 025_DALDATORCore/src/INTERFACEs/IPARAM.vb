' Sets the contract for one device parameter: loading its value from a device, uploading a new
' value, measuring it, and exposing its value, range, unit, text and Windows Forms mask to
' callers. Load and upload both return a PortResponse. The ParamLoaded and ParamUploaded events
' carry ParamLoadEventArgs, and ParamSettingChanged reports changes to a setting. Device ties the
' parameter to an IDevice, and Measurement links it to an IPointStreamMeasurement.
Imports DALDATOR.Core.Structures
Imports System.Windows.Forms.Control
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.EventArgs

Namespace INTERFACEs
''' <summary>
''' Inherits IDisposableEx, so every implementer must also provide that interface's disposal
''' members.
''' </summary>
Public Interface IPARAM
    Inherits IDisposableEx

    ''' <summary>
    ''' lädt den ParamValue vom Device und setzt diesen anschließend
    ''' </summary>
    Function LoadParam() As PortResponse

    ''' <summary>
    ''' lädt, umformatiert, .... und lädt
    ''' </summary>
    ''' <remarks>ist für beliebigen input da</remarks>
    Function UploadParam(ByVal value As Object) As PortResponse

    Sub Measure(ByVal e As ParamMeasureEventArgs)
    Sub MeasureEach(ByVal e As ParamMeasureEventArgs, ByVal ms As Integer)


    ReadOnly Property ParamValueIsVersion() As Boolean

#Region " Events"

    Event ParamLoaded(ByVal sender As Object, ByVal e As ParamLoadEventArgs)
    Event ParamUploaded(ByVal sender As Object, ByVal e As ParamLoadEventArgs)
    Event ParamSettingChanged(ByVal sender As Object, ByVal e As ParamSettingChangedEventArgs)
    Event ParamMaskRefreshRequired(ByVal sender As Object, ByVal e As EventArgs.ParamEventArgs)

#End Region


#Region " Members callers reach through the interface "
    ''' <summary>
    ''' Has the same IDevice type as the Device property of IParamPanel.
    ''' </summary>
    Property Device As IDevice
    Function GetValueDisplayText(value As Object) As String
    ReadOnly Property InvokableForm As Form
    Property LoadRequired As Boolean
    Property Measurement As IPointStreamMeasurement
    Property Node As Object
    Property ParamImage As System.Drawing.Bitmap
    Property ParamMask As Control
    ReadOnly Property ParamMaskEnabled As Boolean
    ReadOnly Property ParamRangeF As RangeF
    ReadOnly Property ParamSupported As Boolean
    Property ParamText As String
    ReadOnly Property ParamUnit As String
    Property ParamValue As Object
    ReadOnly Property ParamValueIsMeasurable As Boolean
    ReadOnly Property ParamValueIsReadOnly As Boolean
    ReadOnly Property ParamValueToDisplayText As String
    Property ParamValueToRangeF As RangeF
    Property ParamValueToStringArray As String()
    Property SelectedSensornumber As Integer
    Property Sensornumber As Integer
    Property ToolTipText As String
#End Region


#Region " Members of the implementing class "
    ''' <summary>
    ''' These two members sit in their own region but are still part of the interface, so every
    ''' implementer must provide them.
    ''' </summary>
    ReadOnly Property ParamValueIsNotNull As Boolean
    ReadOnly Property ParamValueIsStringArray As Boolean
#End Region

End Interface
End Namespace
