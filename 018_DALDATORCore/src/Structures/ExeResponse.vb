' Result of running a wrapped program, created in one of three ways. It can hold a message-box
' text with exit code -1 and no success, a finished process with its output streams and exit code,
' or a bare success for a wrapper type. For processes, the Devcon or DPInst response structure
' interprets the exit code according to the wrapper type, and the flags of both are combined.
' Output is read lazily from the stored readers and logged, and each stream can be read once.
Option Strict On
Imports Microsoft.VisualBasic.CallType

Namespace Structures

    <Diagnostics.DebuggerDisplay("{ToString}")>
    Public Structure ExeResponse

#Region "Values"

        ''' <summary>
        ''' INFO makes StandardOutputReadToEnd return the message text, and ERR makes
        ''' StandardErrorReadToEnd return it. None reads the streams.
        ''' </summary>
        Enum messageBoxStyle
            None
            INFO
            ERR
        End Enum

        Private _messageBoxMessage As String
        Private _messageBoxStyle As messageBoxStyle

        Dim isMessageBox As Boolean

        Dim StandardOutput As IO.StreamReader

        ''' <summary>
        '''only Exceptional strings are reported here. 
        ''' </summary>
        ''' <remarks></remarks>
        Dim StandardError As IO.StreamReader

        ''' <summary>
        ''' exist-code
        ''' after finishing child process -> is returned
        ''' </summary>
        ''' <remarks></remarks>
        Dim ExitCode As Integer

        ''' <summary>
        ''' Only the field matching the wrapper type is filled. The other keeps its default False
        ''' flags, so the Or combinations below reflect just the filled one.
        ''' </summary>
        Dim DevconResponse As Structures.ExeDevconResponse
        Dim DPInstResponse As Structures.ExeDPInstResponse

        Dim IsRebootRequired As Boolean

        Dim IsSuccess As Boolean

        Dim WrapperType As Enums.ExeWrapperType

#End Region

        Overrides Function ToString() As String
            If isMessageBox Then
                Return String.Format("MessageBox: {0}", _messageBoxMessage)
            ElseIf IsSuccess Then
                Return String.Format("Succeed")
            Else
                Return String.Format("ExitCode={0}", ExitCode)
            End If
        End Function

        ''' <summary>
        ''' Shared success values without streams; reading their output yields Nothing.
        ''' </summary>
        Shared SuccessDevconResponse As New ExeResponse(Enums.ExeWrapperType.Devcon)
        Shared SuccessDPInstResponse As New ExeResponse(Enums.ExeWrapperType.DPInst)

#Region "MessageBox"

        Sub New(messageBoxMessage As String, messageBoxStyle As messageBoxStyle, wrapperType As Enums.ExeWrapperType)


            _messageBoxMessage = messageBoxMessage
            _messageBoxStyle = messageBoxStyle

            ExitCode = -1
            IsSuccess = False
            Me.WrapperType = wrapperType

            isMessageBox = True

        End Sub


#End Region

#Region "Process"

        Sub New(args As String, standardOutput As IO.StreamReader, standardError As IO.StreamReader, exitCode As Integer, wrapperType As Enums.ExeWrapperType)

            Me.StandardOutput = standardOutput
            Me.StandardError = standardError

            Me.ExitCode = exitCode
            Select Case wrapperType 'ACHTUNG Hier kein ExeWrapperType.allways (Workflow)
                Case Enums.ExeWrapperType.Devcon : DevconResponse = New ExeDevconResponse(exitCode)
                Case Enums.ExeWrapperType.DPInst : DPInstResponse = New ExeDPInstResponse(args, exitCode)
            End Select
            ' Example: Devcon with exit code 1 gives IsRebootRequired True and IsSuccess False,
            ' since only exit code 0 counts as success. A wrapper type other than Devcon or DPInst
            ' leaves both False.
            IsRebootRequired = DevconResponse.IsRebootRequired Or DPInstResponse.IsRebootRequired

            IsSuccess = DevconResponse.IsSuccess Or DPInstResponse.IsSuccess

            Me.WrapperType = wrapperType

        End Sub


        Function StandardErrorReadToEnd() As String
            If _messageBoxStyle = messageBoxStyle.ERR Then Return _messageBoxMessage
            Return readStreamOutputToEnd(StandardError)
        End Function

        Function StandardOutputReadToEnd() As String
            If _messageBoxStyle = messageBoxStyle.INFO Then Return _messageBoxMessage
            Return readStreamOutputToEnd(StandardOutput)
        End Function

        Private Function readStreamOutputToEnd(stream As IO.StreamReader) As String

            ' Returns Nothing, not an empty string, for a missing, unreadable or exhausted stream.
            ' ReadToEnd consumes the reader, so a second call on the same response returns
            ' Nothing.
            If stream Is Nothing Then Return Nothing
            If stream.BaseStream Is Nothing Then Return Nothing
            If Not stream.BaseStream.CanRead Then Return Nothing
            If stream.EndOfStream Then Return Nothing

            Dim sANSWER As String = stream.ReadToEnd
            Common.DeviceManager.Functions.DeviceManger.WriteLine(Common.DeviceManager.Functions.DeviceManger.StudySubject.wrapperAnswers, String.Format("answer @ExitCode={0}: {1}", ExitCode, sANSWER))
            Return sANSWER
        End Function


#End Region

#Region "Communication"

        Sub New(wrapperType As Enums.ExeWrapperType)
            Me.WrapperType = wrapperType
            IsSuccess = True
        End Sub

#End Region

    End Structure

    Public Structure ExeDevconResponse

        ''' <summary>
        ''' Gibt an, dass ein Fehler vorliegt, (fh Device-Fehler)
        ''' </summary>
        ''' <remarks></remarks>
        Dim ExitError As Enums.ExeDevconExitError
        Dim IsRebootRequired As Boolean
        Dim IsFailure As Boolean
        Dim IsSyntaxError As Boolean
        Dim IsSuccess As Boolean

        Sub New(exitCode As Integer)
            ' Exit codes 0 to 3 each set one flag; any other code leaves all four False.
            IsRebootRequired = (exitCode = 1)
            IsFailure = (exitCode = 2)
            IsSyntaxError = (exitCode = 3)
            IsSuccess = (exitCode = 0)
        End Sub

    End Structure

End Namespace
