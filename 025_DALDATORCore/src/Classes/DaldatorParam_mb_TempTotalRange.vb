' Holds the temperature total range as a read-only RangeF over mbData. It is loaded by the plain
' doLoadParam(e, False) overload, and upload is delegated to ThrowNotSupportedException. Its unit
' text follows the device's TemperatureUnit parameter. The sub range parameter loads this one
' first when LoadRequired and uses its UppData_mb.RangeF as its own allowed range. Values are
' shown as min..max in a range text box mask.
Option Explicit On
Option Strict On

Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.UPP
Imports DALDATOR.Core.EventArgs

Namespace Classes

    Public Class DaldatorParam_mb_TempTotalRange
        Inherits DaldatorParam__commonUpLoad

        Public Sub New(ByVal device As DaldatorDevice)
            MyBase.New(device, New mbData)
            Me.ParamText = "Total Range"
            Me.ParamImage = Global.DALDATOR.Core.My.Resources.range_x16
        End Sub

        Protected Overrides Sub OnDeviceParamUploaded(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.ParamLoadEventArgs)
            If Not e.Param Is Me.DaldatorDevice.TemperatureUnit Then Exit Sub
            If Not e.Response.Result = PortRequestResult.SUCCESS Then Exit Sub
            If Not Me.ParamSupported Then Exit Sub
        End Sub

        Protected Overrides Function doLoadParam(ByVal e As ParamLoadData) As PortResponse
            ' Calls the two-argument overload directly, so no other parameter is loaded first,
            ' unlike the temperature parameter.
            Return doLoadParam(e, False)
        End Function

        Public Overrides Function doUploadParam(ByVal e As ParamUploadData) As PortResponse
            Return CType(ThrowNotSupportedException(Nothing), PortResponse)
        End Function

        Protected Overrides Function CreateParamMask() As System.Windows.Forms.Control
            ' Passes 0 and False to the range text box builder, where the sub range passes True.
            Return CreateParamMask_InputTextBoxRange(0, False)
        End Function

        Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
            ' Any value that is not a RangeF, including Nothing, is replaced by Nothing and
            ' converted to RangeF.
            If TypeOf value Is RangeF Then
            Else
                value = Nothing
            End If
            Return CType(value, RangeF)
        End Function

        Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
            Dim valueT As RangeF = CType(GetValueMaskObject(value), RangeF)
            ' Formats as Min..Max, so a range from 0 to 150 shows "0..150".
            Return String.Format("{0}..{1}", valueT.Min, valueT.Max)
        End Function

        Public Overrides ReadOnly Property ParamSupported() As Boolean
            Get
                ' For 84 and 88 the empty case falls through to the last line, which yields True
                ' because those IDs are positive. Device 45 offers it only to sensors above 0.
                Select Case Me.DeviceID
                    Case 84, 88
                    Case 45
                        Return Me.Sensornumber > 0
                End Select
                Return Me.DeviceID > 0
            End Get
        End Property

        Public Overrides ReadOnly Property ParamValueIsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overrides ReadOnly Property ParamValueIsMeasurable() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property ParamUnit() As String
            Get
                ' The unit is read live from the device's TemperatureUnit parameter, so it follows
                ' unit changes without reloading this value.
                Return Me.DaldatorDevice.TemperatureUnit.TemperatureUnit
            End Get
        End Property

        Public Overrides ReadOnly Property ParamRangeF() As Structures.RangeF
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property UppData_mb() As DALDATOR.Core.UPP.mbData
            Get
                Return CType(Me.UppData, DALDATOR.Core.UPP.mbData)
            End Get
        End Property

        ''' <summary>
        ''' The sub range's ParamRangeF reads UppData_mb.RangeF rather than this property.
        ''' </summary>
        Public Property TemperatureTotalRangeF() As RangeF
            Get
                Return CType(Me.ParamValueToObject, RangeF)
            End Get
            Set(ByVal value As RangeF)
                Me.ParamValueToObject = value
            End Set
        End Property

    End Class

End Namespace
