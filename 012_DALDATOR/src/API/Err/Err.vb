' Collects the numeric result codes of the native layer and turns codes into readable messages.
' General errors start at ERROR_START, misuse errors start at ERROR_BAD_START below ERROR_END, and
' flags start at FLAG_START. ReadLastErrorMessage first raises AP3DLL_ReadLastErrorMessage so a
' subscriber can supply the text for a port. It asks the native PYAPP64 library only when
' Parameter.Is3partHandled rejects that result. The other readers call the library directly,
' convert its Int64 result to text with PtrToStr, and TryThrowException turns any nonzero result
' into an exception.
Imports DALDATOR.API.Usr

Namespace API.Err
Public Module Err

    Public Const NO_ERROR As Int32 = 0

    ''' <summary>
    ''' This has the same value as ERROR_PORT_CLOSED, the first code below; the general errors then
    ''' run from 10000 to 10038.
    ''' </summary>
    Public Const ERROR_START As Int32 = 10000
    ' errors which indicate clear misuse
    Public Const ERROR_BAD_START As Int32 = 10070
    ''' <summary>
    ''' This is the upper bound of the error band. The misuse codes ERROR_BAD_ARG to
    ''' ERROR_BAD_SENADR occupy 10070 to 10079 below it, and flags begin above it at 10100.
    ''' </summary>
    Public Const ERROR_END As Int32 = 10090

#Region "ap_flg.h"
    Public Const FLAG_START As Int32 = 10100
#End Region


#Region "ap_err.h"
    Public Const ERROR_PORT_CLOSED As Int32 = 10000
    Public Const ERROR_PORT_OPENED As Int32 = 10001
    Public Const ERROR_ITEM_NOT_FOUND As Int32 = 10002
    Public Const ERROR_DRIVER As Int32 = 10003
    Public Const ERROR_NO_DEVICE_FOUND As Int32 = 10004
    Public Const ERROR_NO_PORT_FOUND As Int32 = 10005
    Public Const ERROR_NOT_IMPLEMENTED As Int32 = 10006
    Public Const ERROR_UNKOWN_PARAM As Int32 = 10007
    Public Const ERROR_FILE_NOT_FOUND_2 As Int32 = 10008
    Public Const ERROR_INDEX_OUT_OF_RANGE As Int32 = 10009
    Public Const ERROR_NOT_SUPPORTED_2 As Int32 = 10010
    Public Const ERROR_LOAD_NOT_SUPPORTED As Int32 = 10011
    Public Const ERROR_CHANGE_NOT_SUPPORTED As Int32 = 10012

    Public Const ERROR_TIME_OUT As Int32 = 10013
    Public Const ERROR_DISC_REQUIRED As Int32 = 10014
    Public Const ERROR_CONVERT_A2F As Int32 = 10015
    Public Const ERROR_CONVERT_A2N As Int32 = 10016
    Public Const ERROR_CONVERT_S2S As Int32 = 10017
    Public Const ERROR_CONVERT_A2L As Int32 = 10018
    Public Const ERROR_ANSWER_NO As Int32 = 10019
    Public Const ERROR_PARAM_READ As Int32 = 10020
    Public Const ERROR_PARAM_WRITE As Int32 = 10021
    Public Const ERROR_PARAM_GET_PARSE As Int32 = 10022
    Public Const ERROR_PARAM_SET_PARSE As Int32 = 10023
    Public Const ERROR_ANSWER_BAD_LENGTH As Int32 = 10024
    Public Const ERROR_CANCELED As Int32 = 10025
    Public Const ERROR_VALUE_OUT_OF_RANGE As Int32 = 10026
    Public Const ERROR_NO_SENSOR_FOUND As Int32 = 10027

    Public Const ERROR_SENSOR_NOT_FOUND As Int32 = 10028
    Public Const ERROR_INPUT_VALUE As Int32 = 10029
    Public Const ERROR_DEVICE_EXIST As Int32 = 10030
    Public Const ERROR_GENERAL As Int32 = 10031
    Public Const ERROR_FILE_NOT_COMPATIBLE As Int32 = 10032
    Public Const ERROR_PYR_FILE_MISSING As Int32 = 10033
    Public Const ERROR_SENADR_NOT_SUPPORTED As Int32 = 10034
    Public Const ERROR_PORT_REQUIRED As Int32 = 10035
    Public Const ERROR_DEVADR_REQUIRED As Int32 = 10036
    Public Const ERROR_SENADR_REQUIRED As Int32 = 10037
    Public Const ERROR_READ_ONLY As Int32 = 10038

    Public Const ERROR_BAD_ARG As Int32 = 10070
    Public Const ERROR_BAD_PORT As Int32 = 10071
    Public Const ERROR_BAD_VAL As Int32 = 10072
    Public Const ERROR_BAD_ANSWER As Int32 = 10073
    Public Const ERROR_BAD_99VE As Int32 = 10074
    Public Const ERROR_BAD_DEVADR As Int32 = 10075
    Public Const ERROR_BAD_FILE As Int32 = 10076
    Public Const ERROR_BAD_DIR As Int32 = 10077
    Public Const ERROR_BAD_DEVICE_2 As Int32 = 10078
    Public Const ERROR_BAD_SENADR As Int32 = 10079
#End Region

    ''' <summary>
    ''' This equals FLAG_START, so it is the first value of the flag band rather than an error code.
    ''' </summary>
    Public Const FLAG_REQ As Int32 = 10100

    ''' <summary>
    ''' Results of the backup functions (API.Pyr) as PyrSaveLoadEventArgs.hresult carries them.
    ''' </summary>
    Public Enum ERR
        ERR_SUCCESS = NO_ERROR
        ''' <summary>
        ''' This shares 10025 with ERROR_CANCELED, so a canceled backup result compares equal to
        ''' that constant.
        ''' </summary>
        ERR_O_CANCELED = ERROR_CANCELED
    End Enum

    Public Delegate Sub AP3DLL_ReadLastErrorMessageEventHandler(ByRef result As String, port As String)

#Region "AP3DLL zugreifen"
    ''' <summary>
    ''' Handlers receive the message ByRef. With several handlers, each sees the text left by the
    ''' previous one, and the last assignment is what ReadLastErrorMessage gets.
    ''' </summary>
    Public Event AP3DLL_ReadLastErrorMessage As AP3DLL_ReadLastErrorMessageEventHandler

    Private Declare Function pReadErrorMessage Lib "C:\Windows\System32\PYAPP64.dll" Alias "ReadErrorShortMessage" (ByVal hresult As Int64) As Int64

    Private Declare Function pReadLastErrorMessage Lib "C:\Windows\System32\PYAPP64.dll" Alias "ReadLastErrorMessage" () As Int64

    Private Declare Function pReadLastErrorNumber Lib "C:\Windows\System32\PYAPP64.dll" Alias "ReadLastErrorNumber" () As Int64

#End Region

    Function ReadLastErrorMessage(port As String) As String
        ' This starts as Nothing, which is also the value s keeps when no handler is attached.
        Dim s As String = Nothing
        RaiseEvent AP3DLL_ReadLastErrorMessage(s, port)
        ' When Is3partHandled does not accept the subscriber's text, it is replaced by the native
        ' last-error message, so the native text is skipped only for handled results.
        If Parameter.Parameter.Is3partHandled(s) = False Then
            s = Str.Str.PtrToStr(pReadLastErrorMessage)
        End If
        Return s
    End Function

    ''' <summary>
    ''' The string is converted implicitly to Int64 for the native call, so it must be numeric:
    ''' "10025" becomes 10025, while non-numeric text raises InvalidCastException.
    ''' </summary>
    Function ReadErrorMessage(errenum As String) As String
        Return Str.Str.PtrToStr(pReadErrorMessage(errenum))
    End Function


    Function ReadLastErrorNumber() As String
        ' The native Int64 result is read through PtrToStr, so the number arrives as text.
        Return Str.Str.PtrToStr(pReadLastErrorNumber)
    End Function

    Friend Function hresultToErrorMessage(hresult As Int32) As String
        ' Zero is NO_ERROR and maps to Nothing rather than a message. Any other code, for example
        ' 10002, passes through ReadErrorMessage as the text "10002" and is converted back to
        ' 10002 for the native call.
        If hresult = 0 Then
            Return Nothing
        Else
            Return ReadErrorMessage(hresult)
        End If
    End Function

    ''' <summary>
    ''' throws an  exception with message of the last error if hresult contains an error otherwise nothing happens.
    ''' </summary>
    ''' <param name="hresult">a integer value returned from an function of this layer</param>
    Public Sub TryThrowException(hresult As Int32)
        ' The message is looked up for this hresult through ReadErrorMessage, not through
        ' ReadLastErrorMessage, so the AP3DLL event is not raised here. The thrown object is a
        ' plain System.Exception.
        If hresult <> 0 Then
            Throw New Exception(ReadErrorMessage(hresult))
        End If
    End Sub

End Module
End Namespace
