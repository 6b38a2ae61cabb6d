' Describes the central device manager. It exposes the devcon and DPInst wrappers, the USB device
' collection and the setup and installed driver-package collections, and it coordinates
' refreshing, starting and closing them. Refresh comes in several forms that differ in how they
' treat the RefreshBlocked flag, and progress and busy state are exposed alongside. Messages reach
' the user through ShowMessage and ForceShowMessage, and the wrapper-related events let listeners
' follow process starts, completions, message requests and exit or close requests.
Namespace INTERFACEs
    Public Interface IDeviceManager : Inherits IT, ILanguageProperty

#Region "RESET/CLEANUP/...."

        Sub Reboot()
        Function Rescan() As DALDATOR.Core.Structures.ExeResponse
        Function CleanUp() As DALDATOR.Core.Structures.ExeResponse

        Sub ForceItemsRefreshByNextDeviceManagerRefresh()

#End Region

#Region "Form_ItemImage"
#End Region

#Region "Messages"

        Sub ShowException(ByVal ex As Exception)
        Function ShowMessage(ByVal message As String, ByVal style As Microsoft.VisualBasic.MsgBoxStyle) As DialogResult
        Function ForceShowMessage(ByVal message As String, ByVal style As Microsoft.VisualBasic.MsgBoxStyle) As DialogResult
        Function ForceShowMessage(ByVal message As String, ByVal style As Microsoft.VisualBasic.MsgBoxStyle, ByVal buttons As MessageBoxButtons, ByVal defaultButton As MessageBoxDefaultButton) As DialogResult
        Function ShowMessage(ByVal message As String, ByVal style As Microsoft.VisualBasic.MsgBoxStyle, ByVal buttons As MessageBoxButtons, ByVal defaultButton As MessageBoxDefaultButton) As DialogResult

#End Region

        Sub [Exit]()

#Region "REFRESH"

        Sub RefreshNewItems()

        Function Refresh() As Boolean

#Region "Events"

        ''' <summary>
        ''' Each event gets its own delegate even where the signatures match. System.EventArgs is
        ''' written out because the bare name EventArgs in this code refers to the project's own
        ''' argument types, as in EventArgs.ShowMessageRequiredEventArgs.
        ''' </summary>
        Delegate Sub _RefreshedEventHandler(sender As Object, e As System.EventArgs)
        Delegate Sub _RefreshBlockedChangedEventHandler(sender As Object, e As System.EventArgs)
        Delegate Sub _OpModeChangedEventHandler(sender As Object, e As System.EventArgs)
        Delegate Sub _StatusChangedEventHandler(sender As Object, e As System.EventArgs)

        Event _Refreshed As _RefreshedEventHandler
        Event _RefreshBlockedChanged As _RefreshBlockedChangedEventHandler
        Event _OpModeChanged As _OpModeChangedEventHandler
        Event _StatusChanged As _StatusChangedEventHandler

#End Region

        Property RefreshBlocked() As Boolean
        Property Monitored() As Boolean
        ReadOnly Property Progress() As DALDATOR.Core.Classes.AsyncProgress
        Overloads ReadOnly Property IsBusy() As Boolean


        Function RefreshByBlocking() As Boolean

        Overloads Sub RefreshAsyncByBlockingIfNotBlockedAndSecured(ByVal rescan As Boolean)

        Function RefreshIfNotBlocked() As Boolean

#End Region

#Region "START/CLOSE"

        Sub Start()

        Function Close() As Boolean

#End Region

        Property OpMode() As Enums.DeviceManagerOpMode
        ''' <summary>
        ''' Sets OpMode so that the driver installer window returns to DeviceManager mode when it
        ''' finishes.
        ''' </summary>
        Property innerOpMode__4DeviceManager() As Enums.DeviceManagerOpMode
        ReadOnly Property RebootRequired() As Boolean
        ReadOnly Property AdminRightRequired() As Boolean
        ReadOnly Property WindowsupdateInstallerBusy() As Boolean
        ReadOnly Property TestProgramShown() As Boolean
        ''' <summary>
        ''' Devcon, DPInst and USBs can be written, so these parts can be replaced after
        ''' construction, while the two driver-package collections are read-only.
        ''' </summary>
        Property Devcon() As IExeDevconWrapper
        Property DPInst() As IExeDPInstWrapper
        Property USBs() As IUSBCollection
        ReadOnly Property DriverPackages__setup() As IDriverPackageCollection__setup
        ReadOnly Property DriverPackages__installed() As IDriverPackageCollection__installed

#Region "ExeWrapper_Events"

#Region "Events"

        ''' <summary>
        ''' These events use the same argument types as the process events of IExeWrapper, so one
        ''' handler signature fits both when a wrapper's events are passed on.
        ''' </summary>
        Delegate Sub _ShowMessageRequiredEventHandler(sender As Object, e As EventArgs.ShowMessageRequiredEventArgs)
        Delegate Sub _ProcessStartingEventHandler(sender As Object, e As EventArgs.ExeWrapperProcessStartingEventArgs)
        Delegate Sub _ProcessCompletedEventHandler(sender As Object, e As EventArgs.ExeWrapperProcessCompletedEventArgs)
        Delegate Sub _ExitRequiredEventHandler(sender As Object, e As System.EventArgs)
        Delegate Sub _ClosedEventHandler(sender As Object, e As System.EventArgs)

        Delegate Sub _MonitoredContentChangedEventHandler(sender As Object, e As System.EventArgs)

        Event _ShowMessageRequired As _ShowMessageRequiredEventHandler
        Event _ProcessStarting As _ProcessStartingEventHandler
        Event _ProcessCompleted As _ProcessCompletedEventHandler
        Event _ExitRequired As _ExitRequiredEventHandler
        Event _Closed As _ClosedEventHandler
        Event _MonitoredContentChanged As _MonitoredContentChangedEventHandler

#End Region

#End Region

    End Interface
End Namespace
