' Defines what each device must offer so callers can find, connect and configure it without
' knowing its kind. A device is discovered on an IPORT and may report further ports beneath it.
' Its header and parameters are loaded, and single parameters are loaded or uploaded, each call
' answering with a PortResponse. Parameter changes come back as events, while properties tie the
' device to its port, discovery tree node, measurement and parameter panel.
Imports System.Windows.Forms.Control
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.Classes

Namespace INTERFACEs
''' <summary>
''' Device contract for discovery, parameter dialogs and parameter loading and uploading, each
''' reporting through a PortResponse.
''' </summary>
Public Interface IDevice
    Inherits IDisposableEx

    ''' <summary>
    ''' Being a Sub, it returns nothing itself, so any discovery result must travel through the
    ''' progress object or the port.
    ''' </summary>
    Sub doDiscover(ByVal asyncProgress As DiscoverAsyncProgress, ByVal port As IPORT)
    Function GetDiscoverSubPorts(ByVal asyncProgress As DiscoverAsyncProgress, ByVal mainPort As IPORT, ByVal devices As DeviceCollection) As IPORT()
    ''' <summary>
    ''' The overload with owner parents the dialog to the given window.
    ''' </summary>
    Function ShowParamDialog(ByVal sensorNumber As Integer) As DialogResult
    Function ShowParamDialog(ByVal sensorNumber As Integer, ByVal owner As System.Windows.Forms.IWin32Window) As DialogResult

    Function ConnectDevice() As PortResponse
    Function LoadParam(ByVal param As IPARAM) As PortResponse
    Function UploadParam(ByVal param As IPARAM) As PortResponse
    Function LoadDeviceHeader(ByVal timeout As Integer) As PortResponse
    Function LoadDeviceParams(ByVal timeout As Integer) As PortResponse
    ''' <summary>
    ''' The flag tells whether loading stops at the first parameter that fails; the one-argument
    ''' form leaves that choice to the implementing class.
    ''' </summary>
    Function LoadDeviceParams(ByVal timeout As Integer, ByVal bExitOnParamLoadFailed As Boolean) As PortResponse

#Region " EVENTs"
    ''' <summary>
    ''' Same event signatures as IPARAM, so one handler can serve both.
    ''' </summary>
    Event ParamLoaded(ByVal sender As Object, ByVal e As ParamLoadEventArgs)
    Event ParamUploaded(ByVal sender As Object, ByVal e As ParamLoadEventArgs)
    Event ParamSettingChanged(ByVal sender As Object, ByVal e As ParamSettingChangedEventArgs)
    Event ParamMaskRefreshRequired(ByVal sender As Object, ByVal e As EventArgs.ParamEventArgs)
#End Region


#Region " Members callers reach through the interface "
    Property DeviceImage As System.Drawing.Bitmap
    ReadOnly Property DeviceSensors As IPARAM
    ''' <summary>
    ''' Lets callers test for the sensor parameter before they read DeviceSensors.
    ''' </summary>
    ReadOnly Property DeviceSensorsIsNotNothing As Boolean
    ReadOnly Property DisplayText As String
    ReadOnly Property InvokableForm As Form
    Property Measurement As IPointStreamMeasurement
    Property Node As Object
    ReadOnly Property ParamList As ParamCollection
    ReadOnly Property ParamPanel As IParamPanel
    ''' <summary>
    ''' IPORT carries Device and ParamDevice back to this type, so a device and its port point at
    ''' each other.
    ''' </summary>
    Property PORT As IPORT
    ReadOnly Property PortTemplates As IPORT()
    Property SelectedSensornumber As Integer
    Property Sensornumber As Integer
    ReadOnly Property ToDaldatorDevice As DaldatorDevice
    Property TreeNodeTemplate As DiscoverTreeNode
#End Region


#Region " Members of the implementing class "

#End Region


#Region " Members of the implementing class "
    ReadOnly Property IsDaldatorDevice As Boolean
#End Region

End Interface
End Namespace
