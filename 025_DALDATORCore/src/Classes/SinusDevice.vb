' Simulates a signal generator without talking to hardware: connect, header, load and upload all
' succeed at once with an empty answer, and discovery reports a device on every port it is given.
' Three parameters carry the state. The range parameter holds a min/max pair, the interval
' parameter holds a delay in milliseconds, and the signal parameter counts by one on each load
' between the range bounds, reversing at either end and sleeping for the interval first. The
' signal parameter reads the other two through the device and reloads itself whenever the range is
' uploaded.
Imports System.Threading
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.EventArgs

Namespace Classes

	''' <summary>
	''' Sinusgenerator
	''' <para>signal</para>
	''' </summary>
	Public Class SinusDevice : Inherits Device

		Public SignalRange As SinusDeviceRangeParam = New SinusDeviceRangeParam(Me)

		Public SignalInterval As SinusDeviceIntervalParam = New SinusDeviceIntervalParam(Me)

		Public Sub New()
		End Sub

		''' <summary>
		''' The range and interval fields are initialized before this body runs, so
		''' SinusDeviceSignalParam can pick up SignalRange in its constructor. The parameterless
		''' constructor adds no parameters.
		''' </summary>
		Public Sub New(ByVal port As IPORT)
			Me.PORT = port
			ParamList.Add(SignalRange)
			ParamList.Add(SignalInterval)
			ParamList.Add(New SinusDeviceSignalParam(Me))
		End Sub

		Public Overrides Function GetDiscoverSubPorts(ByVal asyncProgress As DiscoverAsyncProgress, ByVal mainPort As IPORT, ByVal devices As DeviceCollection) As IPORT()
			Return New IPORT() {mainPort}
		End Function

		Public Overrides Sub doDiscover(ByVal asyncProgress As DiscoverAsyncProgress, ByVal port As IPORT)
			'Nothing to discover
			asyncProgress.RaisDeviceFound(New DiscoverDeviceCancelEventArgs(New SinusDevice(port), port))
		End Sub

		Protected Overloads Overrides Function doLoadDeviceHeader(ByVal timeout As Integer) As PortResponse
			Return New PortResponse("", PortRequestResult.SUCCESS)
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

		Public Overrides ReadOnly Property PortTemplates() As IPORT()
			Get
				Return New IPORT() {New ComPort}
			End Get
		End Property

		Public Overrides ReadOnly Property DisplayText() As String
			Get
				Return "Sinuns Generator"
			End Get
		End Property

		Public Overrides ReadOnly Property DeviceSensors() As IPARAM
			Get
				Return Nothing
			End Get
		End Property
	End Class

	Public Class SinusDeviceRangeParam : Inherits Param

		Public Sub New(ByVal device As IDevice)
			MyBase.New(device)
		End Sub

		''' <summary>
		''' _rangeF_def is the range reported by ParamRangeF. _rangeF is the current range: upload
		''' sets it, and SinusDeviceSignalParam reads it directly.
		''' </summary>
		Friend _rangeF_def As RangeF
		Friend _rangeF As RangeF

		Protected Overrides Function CreateParamMask() As Control
			Return CreateParamMask_InputTextBoxRange(0, True)
		End Function

		Protected Overrides Function doLoadParam(ByVal e As ParamLoadData) As PortResponse
			' Loading reports the stored current range without any device access.
			e.SetLoadedParam(_rangeF)
			Return New PortResponse("", PortRequestResult.SUCCESS)
		End Function

		Public Overrides Function doUploadParam(ByVal e As ParamUploadData) As PortResponse
			Dim rr As RangeF = e.Value
			' A range whose Diff is below 5 is refused with "Minimum 5!", and _rangeF keeps its
			' previous value.
			If rr.Diff < 5 Then Return New PortResponse("Minimum 5!", PortRequestResult.FAILED)
			' The new range is stored here, where SinusDeviceSignalParam reads it on its next
			' load.
			_rangeF = e.Value
			e.SetLoadedParam(_rangeF)
			Return New PortResponse("", PortRequestResult.SUCCESS)
		End Function

		Protected Overrides Function Measure__Answer2MeasuredValue_OnSuccess(ByVal e As ParamMeasureEventArgs) As Single
		End Function

		Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
			If TypeOf value Is Double Then Return value.ToString
			' A Double is shown as it is. Anything else is treated as a RangeF, so Min 0 and Max
			' 90 show as "0..90".
			Return String.Format("{0}..{1}", CType(value, RangeF).Min, CType(value, RangeF).Max)
		End Function

		Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
			Return value
		End Function

		Public Overrides ReadOnly Property ParamRangeF() As Structures.RangeF
			Get
				' Returns the default range, not the uploaded one held in _rangeF.
				Return _rangeF_def
			End Get
		End Property

		Public Overrides ReadOnly Property ParamValueIsMeasurable() As Boolean
			Get
				Return False
			End Get
		End Property

		Public Overrides ReadOnly Property ParamValueIsReadOnly() As Boolean
			Get
				Return False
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
				Return True
			End Get
		End Property
	End Class

	Public Class SinusDeviceSignalParam : Inherits Param

		''' <summary>
		''' _inc holds the counting direction, True meaning upward, and _value is the last value
		''' produced.
		''' </summary>
		Friend _inc As Boolean = True
		Friend _value As Integer
		Friend WithEvents _rangeParam As SinusDeviceRangeParam
		''' <summary>
		''' Reloading after a range upload clamps the next value into the new bounds at once. This
		''' reload also sleeps for the interval on the thread that raised the event.
		''' </summary>
		Private Sub _rangeParam_ParamUploaded(ByVal sender As Object, ByVal e As ParamLoadEventArgs) Handles _rangeParam.ParamUploaded
			Me.LoadParam()
		End Sub

		Public Sub New(ByVal device As IDevice)
			MyBase.New(device)
			ParamText = "Signal"
			' The direct cast needs the owner to be a SinusDevice whose SignalRange is already
			' set.
			_rangeParam = DirectCast(device, SinusDevice).SignalRange
		End Sub

		Protected Overrides Function CreateParamMask() As Control
			Return CreateParamMask_Label()
		End Function

		Protected Overrides Function doLoadParam(ByVal e As ParamLoadData) As PortResponse
			Dim rr As RangeF = _rangeParam._rangeF
			' Bounds are checked before stepping. Once MaxCritical reports _value, it is clamped
			' to Max and counting turns downward, so the returned value is Max - 1; the
			' MinCritical case mirrors this and returns Min + 1.
			If rr.MaxCritical(_value) Then
				_value = rr.Max
				_inc = False
			ElseIf rr.MinCritical(_value) Then
				_value = rr.Min
				_inc = True
			End If
			' Each load blocks the calling thread for the interval, in milliseconds.
			Thread.Sleep(DirectCast(Me.Device, SinusDevice).SignalInterval._value)
			If _inc Then _value += 1 Else _value -= 1
			e.SetLoadedParam(_value)
			' The counter becomes both the loaded value and the response answer.
			Return New PortResponse(_value, PortRequestResult.SUCCESS)
		End Function
		Public Overrides Function doUploadParam(ByVal e As ParamUploadData) As PortResponse
			' The signal is read-only, so any upload is refused through
			' ThrowNotSupportedException.
			Return ThrowNotSupportedException(Nothing)
		End Function

		Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
			' Val reads the leading number and the "0" format rounds it, so 12.6 shows as "13".
			Return Val(value).ToString("0")
		End Function
		Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
			Return value
		End Function
		Public Overrides ReadOnly Property ParamRangeF() As Structures.RangeF
			Get
				If _rangeParam Is Nothing Then Return Nothing
				' The signal's range follows the current uploaded range, not the default.
				Return _rangeParam._rangeF
			End Get
		End Property
		Public Overrides ReadOnly Property ParamValueIsMeasurable() As Boolean
			Get
				Return True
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
				Return "°"
			End Get
		End Property
		Public Overrides ReadOnly Property ParamMaskEnabled() As Boolean
			Get
				Return True 'get sub classed specific here.
			End Get
		End Property

	End Class

	Public Class SinusDeviceIntervalParam : Inherits Param

		Public Sub New(ByVal device As IDevice)
			MyBase.New(device)
		End Sub
		Friend _value As Integer
		Friend _range_intervall As RangeF
		''' <summary>
		''' The first accepted upload sets this flag. From then on, loads keep the uploaded value
		''' instead of resetting it.
		''' </summary>
		Private _uploaded As Boolean
		Protected Overrides Function CreateParamMask() As Control
			Return CreateParamMask_InputTextBoxValue(0, True)
		End Function

		Protected Overrides Function doLoadParam(ByVal e As ParamLoadData) As PortResponse
			' Until a value is uploaded, each load sets the interval to _range_intervall.Min.
			If Not _uploaded Then _value = _range_intervall.Min
			e.SetLoadedParam(_value)
			Return New PortResponse(_value, PortRequestResult.SUCCESS)
		End Function

		Public Overrides Function doUploadParam(ByVal e As ParamUploadData) As PortResponse
			' Val reads the leading number, e.g. "250ms" gives 250 and "abc" gives 0. A negative
			' value is refused and _value keeps its previous value.
			Dim v As Double = Val(e.Value)
			If v < 0 Then Return New PortResponse("Out of range!", PortRequestResult.FAILED)
			' _value is an Integer, so a fractional entry is rounded when stored: 2.6 becomes 3.
			' Refusing negatives keeps the signal parameter's Thread.Sleep argument at zero or
			' above.
			_value = v
			_uploaded = True
			e.SetLoadedParam(_value)
			Return New PortResponse("", PortRequestResult.SUCCESS)
		End Function

		Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
			Return Val(value).ToString("0")
		End Function

		Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
			Return value
		End Function

		Public Overrides ReadOnly Property ParamRangeF() As Structures.RangeF
			Get
				Return _range_intervall
			End Get
		End Property

		Public Overrides ReadOnly Property ParamValueIsMeasurable() As Boolean
			Get
				Return False
			End Get
		End Property

		Public Overrides ReadOnly Property ParamValueIsReadOnly() As Boolean
			Get
				Return False
			End Get
		End Property

		Public Overrides ReadOnly Property ParamSupported() As Boolean
			Get
				Return True
			End Get
		End Property

		Public Overrides ReadOnly Property ParamUnit() As String
			Get
				Return "ms"
			End Get
		End Property

		Public Overrides ReadOnly Property ParamMaskEnabled() As Boolean
			Get
				Return True
			End Get
		End Property
	End Class

	''' <summary>
	''' These exception types only carry a message, and ParamLoadRequiredException can also be
	''' created without one.
	''' </summary>
	Public Class ParamLoadRequiredException : Inherits Exception
		Public Sub New()
		End Sub
		Public Sub New(ByVal s As String)
			MyBase.New(s)
		End Sub
	End Class
	Public Class ParamUploadFailedException : Inherits Exception
		Public Sub New(ByVal s As String)
			MyBase.New(s)
		End Sub
	End Class
	Public Class ParamUploadFailedWithNoException : Inherits Exception
		Public Sub New()
			Me.New("Device is offline or value out of range!")
		End Sub
		Public Sub New(ByVal s As String)
			MyBase.New(s)
		End Sub
	End Class
End Namespace
