Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.INTERFACEs
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace Classes
<DebuggerDisplay("{ToString}")>
Partial Public MustInherit Class Device
    Implements DALDATOR.Core.INTERFACEs.IDevice

#Region "Declarations"

    ''' <summary>
    ''' Set by the port constructor or the PORT property. Dispose only clears this reference and
    ''' never disposes the port itself.
    ''' </summary>
    Protected _port As IPORT
    Private _paramCollection As New ParamCollection

    ''' <summary>
    ''' Field for storing the device load response.
    ''' </summary>
    ''' <remarks></remarks>
    Private _deviceHeaderLoadResponse As PortResponse
    ''' <summary>
    ''' Holds the result of the latest LoadDeviceParams call, which is only the result of the last
    ''' parameter loaded.
    ''' </summary>
    Private _deviceParamsLoadResponse As PortResponse

    Private _isDisposed As Boolean

#End Region

#Region "Events"

    Public Event SettingsChanged(sender As Object, e As System.EventArgs)
    Public Event ParamLoaded As IDevice.ParamLoadedEventHandler Implements IDevice.ParamLoaded
    Public Event ParamUploaded As IDevice.ParamUploadedEventHandler Implements IDevice.ParamUploaded
    ''' <summary>
    ''' Unlike the other parameter events, this one is not wired to Param in the constructors. It
    ''' fires only when OnParamSettingChanged is called.
    ''' </summary>
    Public Event ParamSettingChanged As IDevice.ParamSettingChangedEventHandler Implements IDevice.ParamSettingChanged
    Public Event ParamMaskRefreshRequired As IDevice.ParamMaskRefreshRequiredEventHandler Implements IDevice.ParamMaskRefreshRequired

#End Region

#Region "Discover Functions"

    ''' <summary>
    ''' Scanns for a device!
    ''' Checks if the incomming port has a device. If a device is found the return param will be set to the entry.
    ''' </summary>
    ''' <param name="asyncProgress">Optional. Parameter to report the caller of the progress making while discover is in prgress.</param>
    ''' <param name="port"></param>
    ''' <remarks></remarks>
    Public MustOverride Sub doDiscover(asyncProgress As DiscoverAsyncProgress, port As DALDATOR.Core.INTERFACEs.IPORT) Implements Core.INTERFACEs.IDevice.doDiscover

    ''' <summary>
    ''' Gets subports from a port. A port can hold other ports.
    ''' </summary>
    ''' <param name="asyncProgress">Optional. Parameter to report the caller of the progress making while discover is in prgress.</param>
    ''' <param name="mainPort">The main port which holds the child port.</param>
    ''' <param name="devices">The list of devices which should be asked for their device type.</param>
    ''' <returns>Returns a list of all ports which can support at least one device. </returns>
    ''' <remarks></remarks>
    Public MustOverride Function GetDiscoverSubPorts(asyncProgress As DiscoverAsyncProgress, mainPort As IPORT, devices As DeviceCollection) As IPORT() Implements Core.INTERFACEs.IDevice.GetDiscoverSubPorts

    Public MustOverride Function ConnectDevice() As PortResponse Implements Core.INTERFACEs.IDevice.ConnectDevice

    Public MustOverride ReadOnly Property PortTemplates As IPORT() Implements IDevice.PortTemplates
    Public MustOverride ReadOnly Property DisplayText As String Implements IDevice.DisplayText
    Public MustOverride ReadOnly Property DeviceSensors As IPARAM Implements IDevice.DeviceSensors

#End Region

#Region "ToString Overrides"

    Public Overrides Function ToString() As String
        ' A device with no parameters is shown as a template, before any header or port check.
        If ParamList.Count = 0 Then
            Return "Template <ParamListCount=0> : " & MyBase.ToString
        End If


        Dim devInfo = Me.DisplayText
        Dim portInfo As String = Nothing
        Dim headerNotLoaded As String = Nothing


        If String.IsNullOrEmpty(devInfo) Then devInfo = " <EmptyDisplayText>" Else devInfo = " " & devInfo

        ' A missing header takes precedence, so no port text is shown until the header loads. With
        ' the header loaded, port "COM3" and display text "Sensor A" give "@COM3 : Sensor A".
        If DeviceHeaderLoaded = False Then
            headerNotLoaded = " <DeviceHeaderNotLoaded>"
        ElseIf Me.PORT Is Nothing Then
            portInfo = "<PORT=null> :"
        Else
            portInfo = String.Format("@{0} :", Me.PORT.DisplayText)
        End If

        Return String.Format("{0}{1}{2}", portInfo, devInfo, headerNotLoaded)
    End Function

#End Region

#Region "Ctor"

    ''' <summary>
    ''' Default Ctor for derivation
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New()
        ' Every device subscribes to the same Param events and re-raises them. These handlers are
        ' removed only in Dispose(True), so a device that is never disposed keeps receiving them.
        AddHandler Param.ParamLoadedEx, AddressOf OnParamLoaded
        AddHandler Param.ParamUploadedEx, AddressOf OnParamUploaded
        AddHandler Param.ParamMaskRefreshRequiredEx, AddressOf OnParamMaskRefreshRequired
    End Sub

    ''' <summary>
    ''' Standart Constructor.
    ''' </summary>
    ''' <param name="port"></param>
    ''' <remarks></remarks>
    Public Sub New(port As IPORT)
        MyBase.New()
        _port = port
        AddHandler Param.ParamLoadedEx, AddressOf OnParamLoaded
        AddHandler Param.ParamUploadedEx, AddressOf OnParamUploaded
        AddHandler Param.ParamMaskRefreshRequiredEx, AddressOf OnParamMaskRefreshRequired
    End Sub

#End Region

#Region "Dispose Ctor+Dtor"

    Public ReadOnly Property IsDisposed As Boolean Implements IDisposableEx.IsDisposed
        Get
            Return _isDisposed
        End Get
    End Property

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If (Not _isDisposed) Then
            'The code in this if statement will only run when disposing is true. This prevents this code from being run by the finalizer.
            If (disposing) Then
                ' Parameters are disposed before the list is cleared, because the collection is
                ' dropped right after.
                Dim par As IPARAM
                For Each par In ParamList
                    par.Dispose()
                Next

                ParamList.Clear()
                _paramCollection = Nothing

                Me.PORT = Nothing

                RemoveHandler Param.ParamLoadedEx, AddressOf OnParamLoaded
                RemoveHandler Param.ParamUploadedEx, AddressOf OnParamUploaded
                RemoveHandler Param.ParamMaskRefreshRequiredEx, AddressOf OnParamMaskRefreshRequired

                Me.Measurement = Nothing


            End If

        End If

        ' The flag is set even on the finalizer path (disposing False), so a later Dispose(True)
        ' does no cleanup.
        _isDisposed = True
    End Sub

    ''' <summary>
    ''' Function to deconstruct the object!
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub


#End Region

#Region "Device Function"

    ''' <summary>
    '''  Loads all parameter of the device
    ''' </summary>
    ''' <param name="timeout">Timeout value in msec</param>
    ''' <returns>Returns the result of the request as portrespnse value.</returns>
    ''' <remarks>
    ''' Work for a default loading procedure. 
    ''' This procedure makes it possible to connect calls to parameter load routines. (Dependend loads..)
    ''' </remarks>
    Protected Overridable Function doLoadDeviceParams(ByVal timeout As Integer, ByVal bExitOnParamLoadFailed As Boolean) As PortResponse
        ' An empty list, or one with no supported parameters, returns this default response
        ' unchanged.
        Dim res As New PortResponse

        For Each par As IPARAM In ParamList

            If par.ParamSupported Then
                ' Only the last loaded parameter's result is kept. With bExitOnParamLoadFailed
                ' False, an earlier failure is overwritten by a later success.
                res = par.LoadParam()

                If res.Result = PortRequestResult.FAILED Then
                    'Error loading parameter!
                    If bExitOnParamLoadFailed Then
                        ' Stopping here leaves the failed response as the overall result, and
                        ' later parameters stay unloaded.
                        Exit For
                    End If
                End If
            End If
        Next

        Return res
    End Function

    ''' <summary>
    ''' Laods a parameter from the device.
    ''' </summary>
    ''' <param name="param">The parameter which should be loaded</param>
    ''' <returns>Returns the result of the request as portrespnse value.</returns>
    ''' <remarks>
    ''' Should returns a empty string if the param is vlaid to use! 
    ''' Message if failed!
    ''' </remarks>
    Public Overridable Function LoadParam(ByVal param As IPARAM) As PortResponse Implements Core.INTERFACEs.IDevice.LoadParam

        If param.ParamSupported = False Then
            ' The parameter text is prefixed so the caller can tell which parameter was refused.
            ' The device is never asked.
            Return New PortResponse(param.ParamText & ": " & New NotSupportedException().Message, PortRequestResult.FAILED)
        End If

        Return doLoadParam(param)
    End Function


    ''' <summary>
    ''' Internal Handler for Loading a parameter from the device
    ''' </summary>
    ''' <param name="param"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected MustOverride Function doLoadParam(ByVal param As IPARAM) As PortResponse


    ''' <summary>
    ''' Uploads a parameter to the device.
    ''' </summary>
    ''' <param name="param"></param>
    ''' <returns>Returns the result of the request as portrespnse value.</returns>
    ''' <remarks></remarks>
    Public Overridable Function UploadParam(ByVal param As IPARAM) As PortResponse Implements Core.INTERFACEs.IDevice.UploadParam

        If param.ParamSupported = False Then
            ' Unlike LoadParam, this message carries no parameter text.
            Return New PortResponse(New NotSupportedException().Message, PortRequestResult.FAILED)
        End If


        Return doUploadParam(param)
    End Function

    ''' <summary>
    ''' Internal handler for Uploading a paramter to the device
    ''' </summary>
    ''' <param name="param"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected MustOverride Function doUploadParam(ByVal param As IPARAM) As PortResponse

    ''' <summary>
    ''' Helper function for the derived classes. Will set the new value and call to trigger for deriving classes to automatically update their settings
    ''' </summary>
    ''' <param name="curValue">The current value of the setting</param>
    ''' <param name="newValue">The value which to set</param>
    ''' <returns>True if the setting has changed</returns>
    ''' <remarks></remarks>
    Protected Function SetNewSetting(Of T)(ByRef curValue As T, ByVal newValue As T) As Boolean
        ' Object.Equals treats two Nothing values as equal and compares boxed values by value, so
        ' an unchanged value never raises SettingsChanged.
        If Object.Equals(curValue, newValue) Then Return False

        ' The field is passed by reference with its own type, so it already holds the new value
        ' when SettingsChanged handlers read it.
        curValue = newValue
        OnSettingsChanged(System.EventArgs.Empty)
        Return True
    End Function

    ''' <summary>
    ''' Only loads the device header. You can use devices without a header by overriding this function. 
    ''' But if you do this, be sure to set _deviceHeaderLoadResponse set to successful response.
    ''' 
    ''' Loads the header of the device  mainly by using the first node of the device definition.
    ''' </summary>
    ''' <param name="timeout">Connection timeout in msec.</param>
    ''' <returns>Returns the result of the request as portrespnse value. True when the header was successfully loaded.</returns>
    ''' <remarks></remarks>
    Protected MustOverride Function doLoadDeviceHeader(ByVal timeout As Integer) As PortResponse
    Public Function LoadDeviceHeader(ByVal timeout As Integer) As PortResponse Implements Core.INTERFACEs.IDevice.LoadDeviceHeader
        'Set default to the first sensor in case of the devic eheader load will set the sensor count!
        Me.Sensornumber = 0

        'Load the device header
        _deviceHeaderLoadResponse = doLoadDeviceHeader(timeout)

        Return _deviceHeaderLoadResponse
    End Function

    ''' <summary>
    ''' Loads all params of the device.
    ''' </summary>
    ''' <param name="timeout"></param>
    ''' <returns>Returns the result of the request as portrespnse value.</returns>
    ''' <remarks></remarks>
    Public Function LoadDeviceParams(ByVal timeout As Integer) As PortResponse Implements Core.INTERFACEs.IDevice.LoadDeviceParams
        ' This overload never stops early, so every supported parameter is tried.
        _deviceParamsLoadResponse = doLoadDeviceParams(timeout, False)
        Return _deviceParamsLoadResponse
    End Function

    ''' <summary>
    ''' Loads all params of the device.
    ''' </summary>
    ''' <param name="timeout"></param>
    ''' <param name="bExitOnParamLoadFailed"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function LoadDeviceParams(ByVal timeout As Integer, ByVal bExitOnParamLoadFailed As Boolean) As PortResponse Implements Core.INTERFACEs.IDevice.LoadDeviceParams
        _deviceParamsLoadResponse = doLoadDeviceParams(timeout, bExitOnParamLoadFailed)
        Return _deviceParamsLoadResponse
    End Function

    Public Function ShowParamDialog(ByVal sensorNumber As Integer) As DialogResult Implements Core.INTERFACEs.IDevice.ShowParamDialog
        Return ShowParamDialog(sensorNumber, Nothing)
    End Function

    Public Function ShowParamDialog(ByVal sensorNumber As Integer, ByVal owner As IWin32Window) As DialogResult Implements Core.INTERFACEs.IDevice.ShowParamDialog
        ' Set before the dialog is built so the panel shows this sensor. A negative number throws
        ' here, before any form exists.
        Me.Sensornumber = sensorNumber

        ' Forms shown with ShowDialog are only hidden on close, so Using is what disposes them.
        Using paramForm As Form = CreateParamDialog(Me.ParamPanel)
            If owner Is Nothing Then
                Return paramForm.ShowDialog()
            Else
                Return paramForm.ShowDialog(owner)
            End If
        End Using
    End Function

#End Region

#Region "CreateParamDialog"

    ''' <summary>
    ''' Factory method for creating the param dialog form
    ''' </summary>
    ''' <returns>Form for manipulating all device params</returns>
    ''' <remarks></remarks>
    Protected Overridable Function CreateParamDialog(paramPanel As IParamPanel) As Form
        Return New ParamDialog(paramPanel)
    End Function

#End Region

#Region "Fire Events"

    Protected Friend Sub OnSettingsChanged(e As System.EventArgs)
        RaiseEvent SettingsChanged(Me, e)
    End Sub

    Protected Friend Sub OnParamLoaded(sender As Object, e As ParamLoadEventArgs)
        ' The sender is the parameter that raised the event, not this device.
        RaiseEvent ParamLoaded(sender, e)
    End Sub

    Protected Friend Sub OnParamUploaded(sender As Object, e As ParamLoadEventArgs)
        RaiseEvent ParamUploaded(sender, e)
    End Sub

    Protected Friend Sub OnParamSettingChanged(sender As Object, e As ParamSettingChangedEventArgs)
        RaiseEvent ParamSettingChanged(sender, e)
    End Sub

    Protected Friend Sub OnParamMaskRefreshRequired(sender As Object, e As EventArgs.ParamEventArgs)
        RaiseEvent ParamMaskRefreshRequired(sender, e)
    End Sub

#End Region

#Region "Properties"


    Public Property PORT As IPORT Implements IDevice.PORT
        Get
            Return _port
        End Get
        Set(value As IPORT)
            _port = value
        End Set
    End Property

    Private _tag As Object

    ''' <summary>
    ''' Object for holding extra information.
    ''' </summary>
    ''' <remarks>
    ''' One use for the tag object is when you scan for a device in a RS-232 chain. 
    ''' In this case every device has its own RS-232 setting. 
    ''' This information is stored in this tag object.
    ''' </remarks>
    Public Property Tag As Object
        Get
            Return _tag
        End Get
        Set(value As Object)
            _tag = value
        End Set
    End Property

    Private _node As Object

    ''' <summary>
    ''' Object for holding extra information.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Node As Object Implements IDevice.Node
        Get
            Return _node
        End Get
        Set(value As Object)
            _node = value
        End Set
    End Property

    Public ReadOnly Property IsDaldatorDevice As Boolean Implements IDevice.IsDaldatorDevice
        Get
            Return TypeOf Me Is DaldatorDevice
        End Get
    End Property


    Public ReadOnly Property ToDaldatorDevice As DaldatorDevice Implements IDevice.ToDaldatorDevice
        Get
            ' Throws InvalidCastException for other device types. Check IsDaldatorDevice first.
            Return DirectCast(Me, DaldatorDevice)
        End Get
    End Property

    ''' <summary>
    ''' Gives access to all parameters.
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property ParamList As ParamCollection Implements IDevice.ParamList
        Get
            Return _paramCollection
        End Get
    End Property

    ''' <summary>
    ''' Gives access to the device header load state.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DeviceHeaderLoaded As Boolean
        Get
            ' Reflects only the most recent LoadDeviceHeader call, so a later failed load turns
            ' this back to False.
            Return _deviceHeaderLoadResponse.Result = PortRequestResult.SUCCESS
        End Get
    End Property

    ''' <summary>
    ''' Gives access to the device params state.
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property DeviceParamsLoaded As Boolean
        Get
            Return _deviceParamsLoadResponse.Result = PortRequestResult.SUCCESS
        End Get
    End Property

    Private _sensorNumber As Integer
    Private _selectedSensornumber As Integer

    Public Property Sensornumber As Integer Implements IDevice.Sensornumber
        Get
            Return _sensorNumber
        End Get
        Set(value As Integer)
            ' Only negative values are rejected. No upper bound against the sensor count is
            ' checked here.
            If value < 0 Then Throw New ArgumentOutOfRangeException("Sensornumber")
            _sensorNumber = value
        End Set
    End Property
    Public Property SelectedSensornumber As Integer Implements IDevice.SelectedSensornumber
        Get
            Return _selectedSensornumber
        End Get
        Set(value As Integer)
            ' Unlike Sensornumber, no range check is made.
            _selectedSensornumber = value
        End Set
    End Property

    Public ReadOnly Property DeviceSensorsIsNothing As Boolean
        Get
            Return Me.DeviceSensors Is Nothing
        End Get
    End Property


    Public ReadOnly Property DeviceSensorsIsNotNothing As Boolean Implements IDevice.DeviceSensorsIsNotNothing
        Get
            Return Not Me.DeviceSensors Is Nothing
        End Get
    End Property

    Private _paramPanel As IParamPanel

    Public Overridable ReadOnly Property ParamPanel As IParamPanel Implements IDevice.ParamPanel
        Get
            ' Created once on first access and reused, so every dialog opened by ShowParamDialog
            ' gets the same panel instance.
            If _paramPanel Is Nothing Then _paramPanel = New ParamPanel(Me)
            Return _paramPanel
        End Get
    End Property

    ''' <summary>
    ''' Gets a instance of a running form which can invokable or an empty form!
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected ReadOnly Property InvokableForm As Form Implements IDevice.InvokableForm
        Get
            Return FormEx.InvokableForm
        End Get
    End Property

    Private _measurement As IPointStreamMeasurement

    Public Property Measurement As IPointStreamMeasurement Implements IDevice.Measurement
        Get
            Return _measurement
        End Get
        Set(value As IPointStreamMeasurement)
            _measurement = value
        End Set
    End Property


    Friend _deviceImage As System.Drawing.Bitmap
    Public Overridable Property DeviceImage As System.Drawing.Bitmap Implements IDevice.DeviceImage
        Get
            Return _deviceImage
        End Get
        Set(value As System.Drawing.Bitmap)
            _deviceImage = value
        End Set
    End Property

    Friend _toolTipText As String
    Public Overridable Property ToolTipText As String
        Get
            Return _toolTipText
        End Get
        Set(value As String)
            _toolTipText = value
        End Set
    End Property

    ''' <summary>
    ''' Template to give a different impact in the impactview.
    ''' </summary>
    ''' <remarks>
    ''' This template is not the real treenode.. It only will be copyed with all settings and used as node!
    ''' </remarks>
    Private _discoverTreeNode As New DiscoverTreeNode


    Public Property TreeNodeTemplate As DiscoverTreeNode Implements IDevice.TreeNodeTemplate
        Get
            Return _discoverTreeNode
        End Get
        Set(value As DiscoverTreeNode)
            ' Nothing can be assigned here; callers that copy the template must allow for it.
            _discoverTreeNode = value
        End Set
    End Property


#End Region


End Class
End Namespace
