' Declares the contract for an item that holds user notifications: callers add notifies, read them
' back as collections by owner and by severity, and query status text and images built from them.
' It also declares a find-solution operation with paired begin and end events, refresh operations,
' busy and kind flags, and hooks to a control, info screen, device manager and context menu.
Namespace INTERFACEs
    ''' <summary>
    ''' Base interface for every item that carries notifications, grouped by TNotifyOwner and split
    ''' into infos, warnings and errors.
    ''' </summary>
    Public Interface IT : Inherits IDisposableEx

        ''' <summary>
        ''' ParamArray lets callers pass any number of notifies in one call, or an explicit array.
        ''' </summary>
        Function AddUserNotify(ParamArray userNotifyArray() As IUserNotify) As Boolean

#Region "FindSolution"

#Region "Events"

        ''' <summary>
        ''' Both delegates have the same signature and share TFindSolutionEventArgs, so one handler
        ''' method can be attached to both events.
        ''' </summary>
        Delegate Sub _FindSolutionBeginEventHandler(ByVal sender As Object, ByVal e As EventArgs.TFindSolutionEventArgs)
        Delegate Sub _FindSolutionEndEventHandler(ByVal sender As Object, ByVal e As EventArgs.TFindSolutionEventArgs)

#End Region

        Event _FindSolutionBegin As _FindSolutionBeginEventHandler
        Event _FindSolutionEnd As _FindSolutionEndEventHandler

        Function FindSolution() As Enums.FindSolutionResult
        ''' <summary>
        ''' This overload takes a single IUserNotify beside the parameterless one; both return a
        ''' FindSolutionResult.
        ''' </summary>
        Function FindSolution(ByVal notify As IUserNotify) As Enums.FindSolutionResult


#End Region

#Region "Refresh"

        Function Refresh() As Boolean

        Sub RefreshProperties()

        Function RefreshNotifies() As Boolean

        ReadOnly Property FindSolutionRequired As Boolean

#End Region

#Region "INFOs"

        ''' <summary>
        ''' This is the default property, so obj(owner) returns the infos for that owner.
        ''' </summary>
        Default ReadOnly Property Item(ByVal owner As Enums.TNotifyOwner) As DALDATOR.Core.Classes.TNotifyCollection

        ReadOnly Property Infos() As DALDATOR.Core.Classes.TNotifyCollection
        ReadOnly Property Warnings() As DALDATOR.Core.Classes.TNotifyCollection
        ReadOnly Property Errors() As DALDATOR.Core.Classes.TNotifyCollection
        ReadOnly Property Notifies() As DALDATOR.Core.Classes.TNotifyCollection
        ReadOnly Property SupportedNotifies() As DALDATOR.Core.Classes.TNotifyCollection

        ''' <summary>
        ''' These properties overload the parameterless Warnings and Errors by their parameter list.
        ''' Unlike Item, they are not the default property, so they must be called by name.
        ''' </summary>
        ReadOnly Property Warnings(ByVal item As Enums.TNotifyOwner) As DALDATOR.Core.Classes.TNotifyCollection
        ReadOnly Property Errors(ByVal item As Enums.TNotifyOwner) As DALDATOR.Core.Classes.TNotifyCollection

        ''' <summary>
        ''' considerInfo defaults to False, so by default only warnings and errors affect the image
        ''' and the message.
        ''' </summary>
        ReadOnly Property StatusImage(Optional ByVal considerInfo As Boolean = False) As Bitmap
        ''' <summary>
        ''' This has the same optional considerInfo flag as StatusImage, so a call that leaves it
        ''' out gets the same False default.
        ''' </summary>
        ReadOnly Property StatusMessage(Optional ByVal considerInfo As Boolean = False) As String

        Property Tag() As Object
        ReadOnly Property InvokableControl() As System.Windows.Forms.Control
        ReadOnly Property InfoScreen() As DALDATOR.Core.Classes.TInfoScreen
        ReadOnly Property DeviceManager() As IDeviceManager
        Property ContextMenu() As DALDATOR.Core.Classes.ToolContextMenuBase
        ''' <summary>
        ''' IsBusy sits beside the narrower IsBusyRefreshing and IsBusyFindSolution flags, and the
        ''' interface does not fix how they relate.
        ''' </summary>
        ReadOnly Property IsBusy() As Boolean
        ReadOnly Property IsEmpty() As Boolean
        ReadOnly Property IsBusyRefreshing() As Boolean
        ReadOnly Property IsBusyFindSolution() As Boolean
        ReadOnly Property IsCache() As Boolean
        ReadOnly Property IsTemplate() As Boolean
        ReadOnly Property ToolTipText() As String

#End Region

    End Interface
End Namespace
