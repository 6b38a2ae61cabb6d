' Declares the common contract for wrappers around an external command-line tool, and the
' devcon-specific extension of it. A caller runs an argument string with RunCommand, optionally
' tagged with a command number and a timeout, and gets back an ExeResponse, which the
' TryShowMessage overloads accept for reporting. Listeners can follow each run through
' _ProcessStarting and _ProcessCompleted.
Imports DALDATOR.Core.Enums

Namespace INTERFACEs

#Region "BaseType1"

    Public Interface IExeWrapper : Inherits IDisposableEx

#Region "ProcessStartingEventHandler"

        Delegate Sub _ProcessStartingEventHandler(ByVal sender As Object, ByVal e As EventArgs.ExeWrapperProcessStartingEventArgs)

#End Region

#Region "ProcessCompletedEventHandler"
        Delegate Sub _ProcessCompletedEventHandler(ByVal sender As Object, ByVal e As EventArgs.ExeWrapperProcessCompletedEventArgs)

#End Region

#Region "Shared Commands"

        Sub RunCommandAndDebugResponses(ByVal s As String)
        ''' <summary>
        ''' The command is an Integer so that values of either ExeDevconCommand or ExeDPInstCommand
        ''' can be passed; both enums use single-bit values that also fit SupportedCommands.
        ''' </summary>
        Sub RunCommandAndDebugResponses(ByVal wrapperCommand As Integer, ByVal s As String)

        Function RunCommand(ByVal s As String) As DALDATOR.Core.Structures.ExeResponse
        Function RunCommand(ByVal command As Integer, ByVal s As String) As DALDATOR.Core.Structures.ExeResponse

        Function RunCommand(ByVal s As String, ByVal timeOut As Integer) As DALDATOR.Core.Structures.ExeResponse
        Function RunCommand(ByVal wrapperCommand As Integer, ByVal s As String, ByVal timeOut As Integer) As DALDATOR.Core.Structures.ExeResponse

#End Region

#Region "TryShowMessage"

        Function TryShowMessage(ByVal response As DALDATOR.Core.Structures.ExeResponse) As Boolean
        Function TryShowMessage(ByVal response As DALDATOR.Core.Structures.ExeResponse, ByVal suppressCriticalMsgBox As Boolean) As Boolean
        Function TryShowMessage(ByVal sender As IT, ByVal response As DALDATOR.Core.Structures.ExeResponse) As Boolean
        Function TryShowMessage(ByVal sender As IT, ByVal response As DALDATOR.Core.Structures.ExeResponse, ByVal suppressCriticalMsgBox As Boolean) As Boolean

#End Region

        Function IsSupported(ByVal command As Integer) As Boolean

        Event _ProcessStarting As _ProcessStartingEventHandler
        Event _ProcessCompleted As _ProcessCompletedEventHandler
        ReadOnly Property Response As DALDATOR.Core.Structures.ExeResponse
        Property SupportedCommands As Integer
        ReadOnly Property DeviceManager As IDeviceManager
        ReadOnly Property CanLaunch As Boolean
        ReadOnly Property IsBusy As Boolean
        ReadOnly Property CurDirectory As String
        ReadOnly Property Type As Enums.ExeWrapperType
        ReadOnly Property CommandFormattedLine(ByVal cmd As Integer) As String
    End Interface

    Public Interface IExeDevconWrapper : Inherits IExeWrapper

        Overloads Sub RunCommandAndDebugResponses(ByVal usb As IUSB, ByVal devconCommand As ExeDevconCommand, ByVal ParamArray commandParam As String())

#Region "RunCommand"

        ''' <summary>
        ''' Here the argument line comes from the device itself, so a caller gives only the command
        ''' and any extra parameters; the ParamArray allows none.
        ''' </summary>
        Overloads Function RunCommand(ByVal usb As IUSB, ByVal devconCommand As ExeDevconCommand, ByVal ParamArray commandParam As String()) As DALDATOR.Core.Structures.ExeResponse

#End Region

#Region "Devcon Commands"

        Function Rescan() As DALDATOR.Core.Structures.ExeResponse


#End Region
    End Interface
#End Region

End Namespace
