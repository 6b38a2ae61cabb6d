' Handles the Profinet IP address of device 45 as editable text on the common upload base with an
' ipData buffer. An upload asks for confirmation, writes the value, sends a restart request and
' then polls the device until it answers again. For display, an eight-digit hex string is turned
' into dotted notation. Support depends on Sensornumber 0 and the hardware state's bPN flag.
Option Explicit On
Option Infer Off

Imports DALDATOR.Core.Strings
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.UPP
Imports DALDATOR.Core.Constantes

Imports System.Windows.Forms

Namespace Classes
    Public Class DaldatorParam_ip
        Inherits DaldatorParam__commonUpLoad


#Region "constructor/destructor"

        Sub New(ByVal device As DaldatorDevice)
            MyBase.New(device, New UPP.ipData)
            ParamText = "Profinet IP"
        End Sub

#End Region 'constructor/destructor

#Region "override ParamLoader/ParamSaver"

        Protected Overrides Function doLoadParam(ByVal e As ParamLoadData) As PortResponse
            Return MyBase.doLoadParam(e)
        End Function

        Public Overrides Function doUploadParam(ByVal e As ParamUploadData) As PortResponse
            ' The dialog says the change only takes effect after a restart and asks whether to
            ' restart now. Any answer but Yes returns SUCCESS with an empty answer and writes
            ' nothing to the device.
            If MessageBox.Show("Änderung wird erst nach Neustart wirksam." & vbCrLf & "Jetzt neu starten?", "Profinet device", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) <> DialogResult.Yes Then
                Return New PortResponse("", Enums.PortRequestResult.SUCCESS)
            End If

            Dim response As PortResponse = MyBase.doUploadParam(e)
            If response.Result = Enums.PortRequestResult.SUCCESS Then
                ' This wait and the polling below run on the calling thread, which therefore
                ' blocks for at least two seconds on this path.
                Threading.Thread.Sleep(1000)
                ' Sends the ga address followed by "re" and a carriage return, waiting up to 1000
                ' ms for a reply ending in a carriage return. The loop always overwrites this
                ' response, so only the polling outcome is returned.
                response = Me.DaldatorDevice.PORT.SendRequest(Me.DaldatorDevice.DeviceAddress_ga.DeviceAddress & "re" & vbCr, vbCr, 1000)
                ' The port is closed here, and each loop attempt reopens it before sending.
                Me.DaldatorDevice.PORT.Close()
                ' Up to ten attempts, one second apart: reopen the port and send "ve", stopping at
                ' the first SUCCESS. Exceptions from Open or SendRequest are swallowed so the next
                ' attempt still runs; such an attempt counts as failed. The returned response is the
                ' last attempt's, so ten failures come back as a failed result, not an exception.
                For i As Integer = 1 To 10
                    Try
                        Threading.Thread.Sleep(1000)
                        Me.DaldatorDevice.PORT.Open()
                        response = Me.DaldatorDevice.PORT.SendRequest(Me.DaldatorDevice.DeviceAddress_ga.DeviceAddress & "ve" & vbCr, vbCr, 1000)
                        If response.Result = Enums.PortRequestResult.SUCCESS Then Exit For
                        Me.DaldatorDevice.PORT.Close()
                    Catch ex As Exception
                        response = New PortResponse(ex.Message, Enums.PortRequestResult.FAILED)
                        Try
                            Me.DaldatorDevice.PORT.Close()
                        Catch
                        End Try
                    End Try
                Next
            End If
            Return response
        End Function

#End Region 'override ParamLoader/ParamSaver

#Region "override Method CreateMask/GetType"
        Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
            Return value
        End Function
        Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
            If value Is Nothing Then Return CStr(value)
            If CStr(value).Contains(".") Then Return CStr(value)
            If Not CStr(value).Length = 8 Then Return CStr(value)
            Dim ipStr1 As String = CStr(Val("&H" & Mid(CStr(value), 1, 2)))
            Dim ipStr2 As String = CStr(Val("&H" & Mid(CStr(value), 3, 2)))
            Dim ipStr3 As String = CStr(Val("&H" & Mid(CStr(value), 5, 2)))
            Dim ipStr4 As String = CStr(Val("&H" & Mid(CStr(value), 7, 2)))

            Return String.Format("{0}.{1}.{2}.{3}", ipStr1, ipStr2, ipStr3, ipStr4)
        End Function
        Protected Overrides Function CreateParamMask() As Control
            Return CreateParamMask_TextBox(False)
        End Function

#End Region 'override Method CreateMask/GetType

#Region "class Specific (Properties/Methods/Events)"
        Public Overrides ReadOnly Property ParamSupported() As Boolean
            Get
                ' Only 45 with Sensornumber 0 can be supported, and then only when bPN is set; any
                ' other combination gives False.
                Select Case DeviceID
                    Case 45
                        If Sensornumber = 0 Then Return Me.DaldatorDevice.DeviceHwSate.uppData_sc.bPN
                End Select
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property ParamValueIsReadOnly() As Boolean
            Get
                Return False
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

        Public ReadOnly Property UppData_ip() As UPP.ipData
            Get
                Return UppData
            End Get
        End Property
        Public Property IP() As String
            Get
                Return CStr(ParamValueToObject)
            End Get
            Set(ByVal value As String)
                ParamValueToObject = value
            End Set
        End Property
#End Region 'class Specific (Properties/Methods/Events)

    End Class


End Namespace
