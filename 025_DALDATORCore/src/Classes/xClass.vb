' Defines a placeholder device that needs no hardware: connect, device-level load and upload
' succeed immediately, and discovery reports a device on every port it is given. Its sensor list
' is a fixed set of three ids, which is loaded as the device header. Its one parameter keeps a
' separate integer per sensor number, shown as OFF or ON. xDeviceXXX supplies the shared parameter
' defaults: a label display, no-op load and upload, read-only and not measurable.
Imports System.Threading
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.EventArgs

Namespace Classes

#Region "xDevice"

'''<summary>
'''xDevice
'''</summary>
Public Class xDevice : Inherits Device

    '''<summary>
    '''xDevice
    '''</summary>
    Public Sub New()
    End Sub

    '''<summary>
	'''Creates a new xDevice instance.
	'''</summary>
    '''<param name="port">The port.</param>
    Public Sub New(ByVal port As IPORT)
		' Only this constructor adds the parameter; the parameterless one leaves ParamList
		' untouched in this class.
		ParamList.Add(New xDeviceParam1(Me))
		Me.PORT = port
    End Sub

	Public Overrides Function GetDiscoverSubPorts(ByVal asyncProgress As DiscoverAsyncProgress, ByVal mainPort As IPORT, ByVal devices As DeviceCollection) As IPORT()
		Return New IPORT() {mainPort}
	End Function

	Public Overrides Sub doDiscover(ByVal asyncProgress As DiscoverAsyncProgress, ByVal port As IPORT)
		asyncProgress.RaisDeviceFound(New DiscoverDeviceCancelEventArgs(New xDevice(port), port))
	End Sub

	''' <summary>
	''' The header load is the sensor parameter's load, so its result is the fixed sensor list.
	''' </summary>
	Protected Overloads Overrides Function doLoadDeviceHeader(ByVal timeout As Integer) As PortResponse
		'loade commonParam
		Return _seParam.LoadParam()
	End Function

	Public Overrides Function ConnectDevice() As PortResponse
		Return New PortResponse("", PortRequestResult.SUCCESS)
	End Function

	Protected Overrides Function doLoadParam(ByVal param As IPARAM) As PortResponse
		Return New PortResponse("", PortRequestResult.SUCCESS)
	End Function

	Protected Overrides Function doUploadParam(ByVal param As IPARAM) As PortResponse
		Return New PortResponse("", PortRequestResult.SUCCESS)
	End Function

	''' <summary>
	''' Erzeugt und liefert ein Array von IPORTs
	''' </summary>
	Public Overrides ReadOnly Property PortTemplates() As IPORT()
		Get
			Return New IPORT() {New ComPort}
		End Get
	End Property

	''' <summary>
	''' Liefet den Namen des Devices
	''' </summary>
	Public Overrides ReadOnly Property DisplayText() As String
		Get
			Return "xDevice"
		End Get
	End Property

	''' <summary>
	''' One instance serves both DeviceSensors and the header load.
	''' </summary>
	Friend _seParam As New xDeviceSensors(Me)
	Public Overrides ReadOnly Property DeviceSensors() As IPARAM
		Get
			Return _seParam
		End Get
	End Property

End Class

#End Region

#Region "xDeviceXXX"

Public MustInherit Class xDeviceXXX : Inherits Param
	Public Sub New(ByVal device As IDevice)
		MyBase.New(device)
	End Sub
	Protected Overrides Function CreateParamMask() As System.Windows.Forms.Control
		Return CreateParamMask_Label()
	End Function

	Protected Overrides Function doLoadParam(ByVal e As ParamLoadData) As PortResponse
		Return New PortResponse("", PortRequestResult.SUCCESS)
	End Function
	Public Overrides Function doUploadParam(ByVal e As ParamUploadData) As PortResponse
		Return New PortResponse("", PortRequestResult.SUCCESS)
	End Function
	Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
		Return CStr(value)
	End Function
	Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
		Return value
	End Function
	Public Overrides ReadOnly Property ParamValueIsMeasurable() As Boolean
		Get
			Return False
		End Get
	End Property
	Public Overrides ReadOnly Property ParamValueIsReadOnly() As Boolean
		Get
			Return True
		End Get
	End Property
	Public Overrides ReadOnly Property ParamSupported() As Boolean
		Get
			Return True
		End Get
	End Property
	Public Overrides ReadOnly Property ParamUnit() As String
		Get
			Return Nothing
		End Get
	End Property
	Public Overrides ReadOnly Property ParamMaskEnabled() As Boolean
		Get
			Return True 'get sub classed specific here.
		End Get
	End Property

End Class

#End Region

#Region "xDeviceSensors"

Public Class xDeviceSensors : Inherits xDeviceXXX

	Public Sub New(ByVal device As IDevice)
		MyBase.New(device)
	End Sub

	Protected Overrides Function doLoadParam(ByVal e As ParamLoadData) As PortResponse
		Dim listOfPorts As New List(Of String)
		' Three ids, matching the three slots kept by xDeviceParam1.
		listOfPorts.Add("#s1")
		listOfPorts.Add("#s2")
		listOfPorts.Add("#s3")
		e.SetLoadedParam(listOfPorts.ToArray)
		Return New PortResponse("", PortRequestResult.SUCCESS)
	End Function

	Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
		If value Is Nothing Then Return "<value=null>"
		Dim total As String = ""
		' Entries are joined with ", ", giving "#s1, #s2, #s3", and an empty sequence gives "".
		For Each one As String In DirectCast(value, IEnumerable(Of String))
			If total = "" Then total += one Else total += ", " + one
		Next
		Return total
	End Function

	Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
		Return value
	End Function

	Public Overrides ReadOnly Property ParamRangeF() As Structures.RangeF
		Get
			Return Nothing
		End Get
	End Property

End Class

#End Region

#Region "xDeviceParam1"

Public Class xDeviceParam1 : Inherits xDeviceXXX
	''' <summary>
	''' There is one slot per sensor number, and each starts at 0, shown as OFF.
	''' </summary>
	Private _listOfInt As New List(Of Integer)
	Public Sub New(ByVal device As IDevice)
		MyBase.New(device)
		ParamText = "Param1"
		_listOfInt.Add(0)
		_listOfInt.Add(0)
		_listOfInt.Add(0)
	End Sub

	Protected Overrides Function doLoadParam(ByVal e As ParamLoadData) As PortResponse
		' ParamText is rewritten on each load. Sensor 2, for example, gives "#2) Param1" and reads
		' slot 1, so sensor numbers 1 to 3 map to slots 0 to 2.
		ParamText = "#" & e.Sensornumber & ") Param1"	'<----display sensornumber
		'just return data depending on the senosrnumber
		e.SetLoadedParam(_listOfInt(e.Sensornumber - 1))
		Return New PortResponse("", PortRequestResult.SUCCESS)
	End Function

	Public Overrides Function doUploadParam(ByVal e As ParamUploadData) As PortResponse
		'upload data
		_listOfInt(e.Sensornumber - 1) = CInt(Val(e.Value))
		Return New PortResponse(CStr(0), PortRequestResult.SUCCESS)
	End Function

	Protected Overrides Function CreateParamMask() As System.Windows.Forms.Control
		Return CreateParamMask_ComboBox()
	End Function

	Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
		' 0 shows "OFF", 1 shows "ON", and any other value shows an empty string.
		Select Case Val(value)
			Case 0
				Return "OFF"
			Case 1
				Return "ON"
		End Select
		Return ""
	End Function

	Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
		Return value
	End Function

	Public Overrides ReadOnly Property ParamRangeF() As Structures.RangeF
		Get
			Return New RangeF(0, 1)
		End Get
	End Property

	Public Overrides ReadOnly Property ParamSupported() As Boolean
		Get
			' Sensor numbers of 0 or below have no slot and report the parameter as unsupported.
			If Me.Sensornumber <= 0 Then Return False
			Return True
		End Get
	End Property
	Public Overrides ReadOnly Property ParamValueIsReadOnly() As Boolean
		Get
			' Overrides the read-only default of xDeviceXXX so that this value can be uploaded.
			Return False
		End Get
	End Property
End Class


#End Region

End Namespace
