' Reads the device ID as a read-only integer parameter. Loading sets the private veData buffer as
' UppData, runs the load request and, on SUCCESS, takes the ID from that buffer; uploading is
' refused.
Option Explicit On
Option Infer Off

Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.UPP
Imports DALDATOR.Core.Constantes

Namespace Classes
    ''' <summary>
    ''' Device ID parameter. It derives straight from UPP.DaldatorParam and keeps its own veData
    ''' buffer instead of using the common upload base.
    ''' </summary>
    Public Class DaldatorParam_ve_DeviceID
        Inherits UPP.DaldatorParam

        ''' <summary>
        ''' One buffer is reused for every load; its DeviceID is the value reported after a
        ''' successful request.
        ''' </summary>
        Private _veData As New veData

#Region "constructor/destructor"

        Sub New(ByVal device As DaldatorDevice)
            MyBase.New(device)
            ParamText = "ID"
        End Sub

#End Region 'constructor/destructor

#Region "override ParamLoader/ParamSaver"
        ''' <summary>
        ''' No TryParse is called here: the ID is read from _veData as it stands after LoadParam,
        ''' with the buffer set as UppData beforehand. Any result other than SUCCESS marks the
        ''' parameter as not loaded.
        ''' </summary>
        Protected Overrides Function doLoadParam(ByVal e As ParamLoadData) As PortResponse
            Me.UppData = _veData
            Dim response As PortResponse = e.LoadParam
            If response.Result = PortRequestResult.SUCCESS Then
                e.SetLoadedParam(_veData.DeviceID)
            Else
                e.SetParamNotLoaded()
            End If
            Return response
        End Function
        Public Overrides Function doUploadParam(ByVal e As ParamUploadData) As PortResponse
            Return ThrowNotSupportedException(Nothing)
        End Function
#End Region 'override ParamLoader/ParamSaver

#Region "override Method CreateMask/GetType"
        ''' <summary>
        ''' Only a boxed Integer passes through; any other value, such as the text "45" or a Long,
        ''' is shown as 0.
        ''' </summary>
        Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
            If TypeOf value Is Integer Then Return value
            Return 0
        End Function
        Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
            Return GetValueMaskObject(value).ToString
        End Function

#End Region 'override Method CreateMask/GetType

#Region "class Specific (Properties/Methods/Events)"
        ''' <summary>
        ''' 45 needs Sensornumber 0. Every other ID returns True, including 0 and negative IDs,
        ''' which the other parameters treat as unsupported.
        ''' </summary>
        Public Overrides ReadOnly Property ParamSupported() As Boolean
            Get
                Select Case DeviceID
                    Case 45
                        Return Sensornumber = 0

                End Select
                Return True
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
                Return Nothing
            End Get
        End Property
        Public Overrides ReadOnly Property ParamRangeF() As RangeF
            Get
                Return Const_EmptyRange
            End Get
        End Property

        Public ReadOnly Property ID() As Integer
            Get
                Return CInt(ParamValueToObject)
            End Get
        End Property
#End Region 'class Specific (Properties/Methods/Events)

    End Class
End Namespace
