' Provides the stream mode setting of the network adapter, sent with the $IF command through
' IFData and shown as a combo box limited to 0 and 1. Loading never queries the device. Uploading
' depends on the chosen mode: polling is sent twice, and burst is sent with failure checks
' suppressed through the _ignoreEx flag, which CheckParamUploadFailedException reads. The data
' port and sample time parameters read this value to decide their mask state.
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs
Imports System.Windows.Forms
Imports System.IO.Ports
Imports DALDATOR.Core.UPP
Imports DALDATOR.Core.Classes
Imports System.Threading.Thread
Namespace Classes

    Public Class DaldatorParam_TcpPort_IF_StreamMode : Inherits DaldatorParam__commonUpLoad
        Public Sub New(device As IDevice)
            MyBase.New(device, New IFData)
            Me.ParamText = "Stream mode"
        End Sub

        Protected Overrides Function doLoadParam(e As ParamLoadData) As PortResponse
            ' Reports "9" as the loaded value and returns success without sending any request.
            e.SetLoadedParam("9")
            Dim resp As New PortResponse("", PortRequestResult.SUCCESS)
            Return resp
        End Function

        ''' <summary>
        ''' True only during a burst upload. The Finally below resets it, so an exception thrown by
        ''' the upload cannot leave checks switched off.
        ''' </summary>
        Friend _ignoreEx As Boolean
        Public Overrides Function doUploadParam(e As ParamUploadData) As PortResponse
            Select Case CInt(Val(e.Value))
                Case DaldatorTcpPortStreamMode.Polling
                    ' Polling is uploaded twice with a 100 ms pause between the sends. The first
                    ' response is discarded and the second is returned.
                    MyBase.doUploadParam(e)
                    Sleep(100)
                    Return MyBase.doUploadParam(e)

                Case DaldatorTcpPortStreamMode.Burst
                    Try
                        ' While the flag is set, the override below skips the base failure check.
                        ' The sent value, for example "1", is recorded as loaded whatever the
                        ' reply.
                        _ignoreEx = True
                        Dim resp As PortResponse = MyBase.doUploadParam(e)
                        e.SetLoadedParam(CInt(Val(e.Value)).ToString("0"))

                    Finally
                        _ignoreEx = False
                    End Try
            End Select
            ' Burst and any value outside the two modes end here with a success result built
            ' locally; an unknown value sends nothing at all.
            Dim resp_ignoreEx As New PortResponse("", PortRequestResult.SUCCESS)
            Return resp_ignoreEx

        End Function

        Protected Overrides Sub CheckParamUploadFailedException(resp As Structures.PortResponse)
            If _ignoreEx Then Return
            MyBase.CheckParamUploadFailedException(resp)
        End Sub


        Protected Overrides Function GetValueDisplayText(value As Object) As String
            Return GetValueMaskObject(value).ToString
        End Function
        Protected Overrides Function GetValueMaskObject(value As Object) As Object
            ' Val reads the leading number and the result is converted to the enum. The display
            ' text is therefore the member name, or the number if no member matches.
            Dim mode As DaldatorTcpPortStreamMode = Val(value)
            Return mode
        End Function
        Protected Overrides Function CreateParamMask() As Control
            Return Me.CreateParamMask_ComboBox
        End Function

        Public Overrides ReadOnly Property ParamMaskEnabled As Boolean
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Returnr range of valid values for this param. If ranges are not used for this param nothing is returned.
        ''' </summary>
        Public Overrides ReadOnly Property ParamRangeF As Structures.RangeF
            Get
                Return New Structures.RangeF(0, 1)
            End Get
        End Property
        Public Overrides ReadOnly Property ParamSupported As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overrides ReadOnly Property ParamUnit As String
            Get
                Return ""
            End Get
        End Property
        Public Overrides ReadOnly Property ParamValueIsMeasurable As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property ParamValueIsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property


        Public ReadOnly Property UppData_IF As IFData
            Get
                Return UppData
            End Get
        End Property

    End Class

End Namespace
