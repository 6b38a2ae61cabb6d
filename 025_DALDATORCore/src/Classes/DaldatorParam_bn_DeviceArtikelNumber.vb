' Wraps the device's article number as a read-only parameter built on the common upload base with
' a bnData buffer. For the listed device IDs, loading reads the value from the device; for any
' other ID it uses a fixed "000000" answer, and uploading is refused. The value is handled and
' shown as an integer.
Option Explicit On
Option Infer Off

Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.UPP
Imports DALDATOR.Core.Constantes

Namespace Classes
    Public Class DaldatorParam_bn_DeviceArtikelNumber
        Inherits DaldatorParam__commonUpLoad


#Region "constructor/destructor"

        Sub New(ByVal device As DaldatorDevice)
            MyBase.New(device, New UPP.bnData)
            ParamText = "Article"
        End Sub

#End Region 'constructor/destructor

#Region "override ParamLoader/ParamSaver"
        ''' <summary>
        ''' For IDs in the list, the base overload sends the device request. For every other ID no
        ''' request is sent and the method still reports SUCCESS with the fixed answer, so a caller
        ''' cannot tell the two paths apart by the result.
        ''' </summary>
        Protected Overrides Function doLoadParam(ByVal e As ParamLoadData) As PortResponse
            Dim response As New PortResponse
            Select Case DeviceID
                Case 25, 26, 27, 28 _
                    , 81, 82, 83, 87, 90, "06", "11", "12", "52", "54", 56, "57" _
                    , "60", "63", 65, "70", 78, "71", "72", "73", 74, "75", "76", _
                        "77", "79", "78", "80", 84, 88, "85", 45
                    response = doLoadParam(e, False)
                Case Else
                    response = New PortResponse("000000", PortRequestResult.SUCCESS)
                    ' The TryParse result is not checked; whatever bnData holds after parsing
                    ' "000000" becomes the loaded value.
                    UppData_bn.TryParse(response.Answer)
                    e.SetLoadedParam(UppData_bn.DeviceArticleNumber)
            End Select
            Return response
        End Function
        Public Overrides Function doUploadParam(ByVal e As ParamUploadData) As PortResponse
            Return ThrowNotSupportedException(Nothing)
        End Function
#End Region 'override ParamLoader/ParamSaver

#Region "override Method CreateMask/GetType"

        ''' <summary>
        ''' Val then CInt turns text into an integer: "000123" gives 123, and non-numeric text gives
        ''' 0.
        ''' </summary>
        Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
            Return CInt(Val(value))
        End Function
        Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
            Return GetValueMaskObject(value).ToString
        End Function
#End Region 'override Method CreateMask/GetType

#Region "class Specific (Properties/Methods/Events)"
        Public Overrides ReadOnly Property ParamSupported() As Boolean
            Get
                Select Case DeviceID
                    ' For 45 this first Case matches, so the result is True whatever Sensornumber
                    ' holds. 84 and 88 need Sensornumber 0, and any other ID only needs to be
                    ' positive.
                    Case 45
                        Return True

                    Case 84, 88, 45
                        Return Sensornumber = 0

                    Case Else
                        Return DeviceID > 0

                End Select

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
                Return ""
            End Get
        End Property
        Public Overrides ReadOnly Property ParamRangeF() As RangeF
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property UppData_bn() As UPP.bnData
            Get
                Return UppData
            End Get
        End Property
        Public Property DeviceArticleNumber() As Integer
            Get
                Return CInt(ParamValueToObject)
            End Get
            Set(ByVal value As Integer)
                ParamValueToObject = value
            End Set
        End Property

#End Region 'class Specific (Properties/Methods/Events)

    End Class


End Namespace
