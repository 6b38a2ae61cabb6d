Imports DALDATOR.Core.Structures
Imports System.Windows.Forms.Control
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.EventArgs

Namespace INTERFACEs
''' <summary>
''' A single device parameter that is loaded from and uploaded to its device.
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

    ''' <summary>
    ''' The same four events as IDevice, with matching argument types.
    ''' </summary>
    Event ParamLoaded(ByVal sender As Object, ByVal e As ParamLoadEventArgs)
    Event ParamUploaded(ByVal sender As Object, ByVal e As ParamLoadEventArgs)
    Event ParamSettingChanged(ByVal sender As Object, ByVal e As ParamSettingChangedEventArgs)
    Event ParamMaskRefreshRequired(ByVal sender As Object, ByVal e As ParamEventArgs)

#End Region

End Interface
End Namespace
