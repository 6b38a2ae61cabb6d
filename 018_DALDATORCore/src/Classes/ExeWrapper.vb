' Wraps an external console tool as a Process subclass that starts hidden with its standard
' streams redirected. The runCommand overloads append extra parameters and fill in the no-command
' (-1000) and no-timeout (-1) markers, then all end in RunCommand with command, argument and
' timeout. That method declines to start without the executable or during another run, raises
' _ProcessStarting, runs and drains the tool, logs the call, raises _ProcessCompleted and returns
' Response. Supported commands form a flag mask filled lazily from getSupportedFunctionsMethod and
' checked by IsSupported. The public TryShowMessage overloads read the response text and hand it
' to the subclass's protected overload.
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
Partial Public MustInherit Class ExeWrapper
    Inherits System.Diagnostics.Process
    Implements INTERFACEs.IExeWrapper

#Region "fields"
    ''' <summary>
    ''' Wrapper command value used for runs started from a bare argument line; it reaches the event
    ''' arguments unchanged.
    ''' </summary>
    Private Const _constNullWrapperCommand As Int32 = -1000
    ''' <summary>
    ''' Any timeout that is not positive, this one included, makes RunCommand wait for the tool
    ''' without a limit.
    ''' </summary>
    Private Const _constNullTimeOut As Int32 = -1

    Private _isDisposed As Boolean
    ''' <summary>
    ''' Set by a subclass just before a run, passed into both event arguments, and reset to Nothing
    ''' after the completed event.
    ''' </summary>
    Protected Friend _T As INTERFACEs.IT

    Private _supportedCommands As Int32
    Public Event _ProcessStarting As INTERFACEs.IExeWrapper._ProcessStartingEventHandler Implements INTERFACEs.IExeWrapper._ProcessStarting
    Public Event _ProcessCompleted As INTERFACEs.IExeWrapper._ProcessCompletedEventHandler Implements INTERFACEs.IExeWrapper._ProcessCompleted
    Private _deviceManager As INTERFACEs.IDeviceManager

    ''' <summary>
    ''' True only while RunCommand waits for the tool to exit, not during stream handling or
    ''' logging.
    ''' </summary>
    Private _isBusy As Boolean
    ''' <summary>
    ''' Guards against overlapping runs on this one Process: a call made while a run is in progress
    ''' returns Nothing, and the Finally in RunCommand clears the flag.
    ''' </summary>
    Private _runCommandIsRunning As Boolean
    ''' <summary>
    ''' Standard output and error of the last run, read while it ran; Response hands these on.
    ''' </summary>
    Private _standardOutput As IO.StreamReader
    Private _standardError As IO.StreamReader

#End Region

#Region "methods & funcs"

    Public Sub New(deviceManager As INTERFACEs.IDeviceManager)
        _deviceManager = deviceManager
        ' Calls the overridable AppPath before a subclass's own field initializers have run, so a
        ' subclass that builds its path from fields has to set FileName again in its own
        ' constructor.
        Me.StartInfo.FileName = Me.AppPath
        Me.StartInfo.RedirectStandardError = True
        Me.StartInfo.RedirectStandardInput = True
        Me.StartInfo.RedirectStandardOutput = True
        Me.StartInfo.UseShellExecute = False
        Me.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        Me.StartInfo.CreateNoWindow = True
    End Sub

    Protected MustOverride Function getSupportedFunctionsMethod() As Int32

    Protected MustOverride ReadOnly Property AppPath As String

    Public MustOverride ReadOnly Property Type As Enums.ExeWrapperType Implements IExeWrapper.Type

    ''' <summary>
    ''' The argument line of a wrapper command, with {0} for the caller's value.
    ''' </summary>
    Public MustOverride ReadOnly Property CommandFormattedLine(ByVal cmd As Int32) As String Implements IExeWrapper.CommandFormattedLine

    ''' <summary>
    ''' Returns 0 without running the tool in design mode or when the executable is missing.
    ''' </summary>
    Protected Friend Function getSupportedFunctions() As Int32
        If Common.DeviceManager.Properties.DeviceManger.IsDesignMode Then Return 0
        If Not Me.CanLaunch Then Return 0
        Return Me.getSupportedFunctionsMethod
    End Function

    ''' <summary>
    ''' The mask is queried only while it is 0, so a non-zero result is kept for the wrapper's life,
    ''' while a mask that stays 0 is queried again at the next check. If the executable disappears,
    ''' the mask is reset to 0, so it is queried again once the file is back.
    ''' </summary>
    Protected Sub setStateSupportedCommands()
        If Me.CanLaunch Then
            If Me.SupportedCommands = 0 Then Me.SupportedCommands = Me.getSupportedFunctions()
        Else
            If Me.SupportedCommands > 0 Then Me.SupportedCommands = 0
        End If
    End Sub

    Public ReadOnly Property IsDisposed As Boolean Implements IExeWrapper.IsDisposed
        Get
            Return Me._isDisposed
        End Get
    End Property

    Protected Overrides Sub Dispose(disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Public Overridable ReadOnly Property CurDirectory As String Implements IExeWrapper.CurDirectory
        Get
            Return CurDir()
        End Get
    End Property

    Public Sub RunCommandAndDebugResponses(ByVal s As String) Implements IExeWrapper.RunCommandAndDebugResponses
        Me.RunCommandAndDebugResponses(_constNullWrapperCommand, s)
    End Sub

    Public Sub RunCommandAndDebugResponses(ByVal warpperCommand As Int32, ByVal s As String) Implements IExeWrapper.RunCommandAndDebugResponses
        Me.RunCommand(warpperCommand, s)
        Me.debugResponses()
    End Sub

    ''' <summary>
    ''' Reads the stored readers to their end, so later reads of these same reader objects return
    ''' nothing more; an empty stream prints no header.
    ''' </summary>
    Protected Sub debugResponses()
        Dim sTemp As String

        sTemp = Me._standardOutput.ReadToEnd()
        If Not String.IsNullOrEmpty(sTemp) Then
            Console.WriteLine("OUTPUT::")
            Console.WriteLine(sTemp)
        End If

        sTemp = Me._standardError.ReadToEnd()
        If Not String.IsNullOrEmpty(sTemp) Then
            Console.WriteLine("ERROR::")
            Console.WriteLine(sTemp)
        End If
    End Sub

    Protected Overridable Function runCommand(s As String, ParamArray commandParam As String()) As DALDATOR.Core.Structures.ExeResponse
        Return Me.runCommand(_constNullWrapperCommand, s, commandParam)
    End Function

    Protected Overridable Function runCommand(wrapperCommand As Int32, ByVal s As String, ParamArray commandParam As String()) As DALDATOR.Core.Structures.ExeResponse
        Return Me.runCommand(wrapperCommand, s, _constNullTimeOut, commandParam)
    End Function

    Protected Overridable Function runCommand(ByVal s As String, timeOut As Int32, ParamArray commandParam As String()) As DALDATOR.Core.Structures.ExeResponse
        Return Me.runCommand(_constNullWrapperCommand, s, timeOut, commandParam)
    End Function

    ''' <summary>
    ''' Each parameter is appended after a single space; for example, "Enable" with parameters "a"
    ''' and "b" becomes "Enable a b".
    ''' </summary>
    Protected Overridable Function runCommand(wrapperCommand As Int32, ByVal s As String, timeOut As Int32, ParamArray commandParam As String()) As DALDATOR.Core.Structures.ExeResponse
        If commandParam IsNot Nothing Then
            If commandParam.Length > 0 Then
                For Each cp As String In commandParam
                    s += String.Format(" {0}", cp)
                Next
            End If
        End If

        Return Me.RunCommand(wrapperCommand, s, timeOut)
    End Function

    ''' <summary>
    ''' Executes the command_line.
    ''' </summary>
    ''' <param name="s">Name of the s_tring.</param>
    Public Function RunCommand(ByVal s As String) As Structures.ExeResponse Implements IExeWrapper.RunCommand
        Return Me.RunCommand(_constNullWrapperCommand, s)
    End Function

    Public Function RunCommand(wrapperCommand As Int32, ByVal s As String) As Structures.ExeResponse Implements IExeWrapper.RunCommand
        Return Me.RunCommand(wrapperCommand, s, _constNullTimeOut)
    End Function

    ''' <summary>
    ''' Executes the command_line.
    ''' </summary>
    ''' <param name="s">Name of the s_tring.</param>
    Public Function runCommand(ByVal s As String, timeOut As Int32) As Structures.ExeResponse Implements IExeWrapper.RunCommand
        Return Me.RunCommand(_constNullWrapperCommand, s, timeOut)
    End Function

    Public Function RunCommand(wrapperCommand As Int32, ByVal argument As String, timeOut As Int32) As Structures.ExeResponse Implements IExeWrapper.RunCommand

        ' Both early returns happen before the flag is set. The design-mode return below passes
        ' through the outer Finally, so no path leaves the guard held.
        If Not IO.File.Exists(Me.StartInfo.FileName) Then Return Nothing ' CAUTION ::  NO Exe

        If Me._runCommandIsRunning Then Return Nothing

        Me._runCommandIsRunning = True
        Try

        If Common.DeviceManager.Properties.DeviceManger.IsDesignMode Then
            Return Nothing
        End If

        ' The starting event fires before the stopwatch starts, so time spent in handlers is not
        ' part of the logged duration.
        Me.OnProcessStarting(New EventArgs.ExeWrapperProcessStartingEventArgs(Me._T, wrapperCommand, argument))
        Dim sw As New Stopwatch
        sw.Reset()
        sw.Start()
        Me.StartInfo.Arguments = argument
        Me.Start()
        ' Both streams are read while the tool runs, so output larger than a pipe cannot block it.
        Dim output As Task(Of String) = Me.StandardOutput.ReadToEndAsync()
        Dim [error] As Task(Of String) = Me.StandardError.ReadToEndAsync()
        Try
            Me._isBusy = True
            ' With a positive timeout, the tool gets that many milliseconds. On expiry it is
            ' killed and then waited for without a limit, so ExitCode can be read afterwards.
            If timeOut > 0 Then
                If Not Me.WaitForExit(timeOut) Then
                    Me.Kill()
                    Me.WaitForExit()
                End If
            Else
                Me.WaitForExit()
            End If
        Finally
            Me._isBusy = False
        End Try
        ' The drained text is kept as UTF-8 bytes in memory-backed readers, so Response no longer
        ' depends on the process's pipes.
        Me._standardOutput = New IO.StreamReader(New IO.MemoryStream(System.Text.Encoding.UTF8.GetBytes(output.Result)))
        Me._standardError = New IO.StreamReader(New IO.MemoryStream(System.Text.Encoding.UTF8.GetBytes([error].Result)))

        Dim s As String = argument
        ' The log line shows the elapsed time, four spaces, and then the executable path. In that
        ' path, the drivers folder prefix and then any remaining current-directory prefix are
        ' replaced by ".", and the argument follows in quotes.
        s = Me.StartInfo.FileName.Replace(String.Concat(DirectoryEx.CcDir(CurDir), "usb drivers"), ".") & " """ & argument & """"
        s = s.Replace(CurDir(), ".")
        s = String.Concat(sw.Elapsed.ToString, "    ", s)
        Common.DeviceManager.Functions.DeviceManger.WriteLine(Common.DeviceManager.Functions.DeviceManger.StudySubject.wrapperCommands, s)

        ' Response builds a new ExeResponse on every read, here once for the event and once for
        ' the return value, both over the same reader objects.
        Me.OnProcessCompleted(New EventArgs.ExeWrapperProcessCompletedEventArgs(Me._T, wrapperCommand, argument, Me.Response))
        Me._T = Nothing

        Return Me.Response
        Finally
            Me._runCommandIsRunning = False
        End Try
    End Function

    ''' <summary>
    ''' A non-null sender becomes a heading; for example, sender "X" and message "M" give "X:", two
    ''' line breaks, then "M". Without a device manager, the plain MsgBox result is cast to a
    ''' DialogResult.
    ''' </summary>
    Protected Overridable Function ShowMessage(sender As INTERFACEs.IT, message As String, style As MsgBoxStyle) As System.Windows.Forms.DialogResult
        If sender IsNot Nothing Then
            message = String.Format("{0}:{1}{1}{2}", sender.ToString, vbNewLine, message)
        End If
        If DeviceManager Is Nothing Then
            Return CType(MsgBox(message, style), System.Windows.Forms.DialogResult)
        Else
            Return Me.DeviceManager.ShowMessage(message, style)
        End If
    End Function

#End Region

#Region "properties"

    ''' <summary>
    ''' Built from the current Arguments, the stored readers and ExitCode. Process.ExitCode throws
    ''' until a started process has exited, so reading this before any finished run fails.
    ''' </summary>
    Public ReadOnly Property Response As DALDATOR.Core.Structures.ExeResponse Implements Core.INTERFACEs.IExeWrapper.Response
        Get
            Return New DALDATOR.Core.Structures.ExeResponse(Me.StartInfo.Arguments, Me._standardOutput, Me._standardError, Me.ExitCode, Me.Type)
        End Get
    End Property

    ''' <summary>
    ''' True only when every bit of command is in the mask. For example, a mask of 6 (binary 110)
    ''' supports 2 and 6 but not 1 or 3, and a command of 0 always passes. Each call first brings
    ''' the mask up to date.
    ''' </summary>
    Public Overridable Function IsSupported(command As Int32) As Boolean Implements IExeWrapper.IsSupported
        Me.setStateSupportedCommands()
        Return (Me.SupportedCommands And command) = command
    End Function

    Public Overridable Property SupportedCommands As Int32 Implements Core.INTERFACEs.IExeWrapper.SupportedCommands
        Get
            Return _supportedCommands
        End Get
        Set(value As Int32)
            _supportedCommands = value
        End Set
    End Property

    ''' <summary>
    ''' Tries to show message.
    ''' </summary>
    Protected MustOverride Function TryShowMessage(sender As INTERFACEs.IT, sError As String, sInfo As String, respose As Structures.ExeResponse, suppressCriticalMsgBox As Boolean) As Boolean

    Public Overridable Function TryShowMessage(response As Structures.ExeResponse) As Boolean Implements Core.INTERFACEs.IExeWrapper.TryShowMessage
        Return Me.TryShowMessage(Nothing, response)
    End Function

    Public Overridable Function TryShowMessage(sender As INTERFACEs.IT, response As Structures.ExeResponse) As Boolean Implements Core.INTERFACEs.IExeWrapper.TryShowMessage
        Return Me.TryShowMessage(sender, response, False)
    End Function

    Public Overridable Function TryShowMessage(response As Structures.ExeResponse, suppressCriticalMsgBox As Boolean) As Boolean Implements Core.INTERFACEs.IExeWrapper.TryShowMessage
        Return Me.TryShowMessage(Nothing, response, suppressCriticalMsgBox)
    End Function

    ''' <summary>
    ''' A read that throws leaves its text Nothing, which the subclass treats like empty text. The
    ''' shorter overloads default sender to Nothing and suppressCriticalMsgBox to False.
    ''' </summary>
    Public Overridable Function TryShowMessage(sender As INTERFACEs.IT, response As Structures.ExeResponse, suppressCriticalMsgBox As Boolean) As Boolean Implements Core.INTERFACEs.IExeWrapper.TryShowMessage
        Dim sError As String = Nothing
        Dim sInfo As String = Nothing
        Try
            sError = response.StandardErrorReadToEnd
        Catch ex As Exception

        End Try
        Try
            sInfo = response.StandardOutputReadToEnd
        Catch ex As Exception

        End Try

        Return Me.TryShowMessage(sender:=sender, sError:=sError, sInfo:=sInfo, respose:=response, suppressCriticalMsgBox:=suppressCriticalMsgBox)
    End Function

    Protected Overridable Sub OnProcessStarting(e As EventArgs.ExeWrapperProcessStartingEventArgs)
        RaiseEvent _ProcessStarting(Me, e)
    End Sub

    Protected Overridable Sub OnProcessCompleted(e As EventArgs.ExeWrapperProcessCompletedEventArgs)
        RaiseEvent _ProcessCompleted(Me, e)
    End Sub

    Public ReadOnly Property DeviceManager As IDeviceManager Implements IExeWrapper.DeviceManager
        Get
            Return Me._deviceManager
        End Get
    End Property

    ''' <summary>
    ''' False when there is no StartInfo, when the disposed flag is set, or when the executable file
    ''' is missing; RunCommand makes the same file test itself.
    ''' </summary>
    Public ReadOnly Property CanLaunch As Boolean Implements IExeWrapper.CanLaunch
        Get
            If Me.StartInfo Is Nothing Then Return False
            If Me.IsDisposed Then Return False
            Return IO.File.Exists(Me.StartInfo.FileName)
        End Get
    End Property

    Public ReadOnly Property IsBusy As Boolean Implements IExeWrapper.IsBusy
        Get
            Return Me._isBusy
        End Get
    End Property

#End Region


End Class
End Namespace
