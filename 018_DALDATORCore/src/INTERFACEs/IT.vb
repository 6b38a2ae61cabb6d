Namespace INTERFACEs
    ''' <summary>
    ''' Base interface for every item that carries notifications, grouped by TNotifyOwner and split
    ''' into infos, warnings and errors.
    ''' </summary>
    Public Interface IT : Inherits IDisposableEx

        Function AddUserNotify(ParamArray userNotifyArray() As IUserNotify) As Boolean

#Region "FindSolution"

#Region "Events"

        Delegate Sub _FindSolutionBeginEventHandler(ByVal sender As Object, ByVal e As EventArgs.TFindSolutionEventArgs)
        Delegate Sub _FindSolutionEndEventHandler(ByVal sender As Object, ByVal e As EventArgs.TFindSolutionEventArgs)

#End Region

        Function FindSolution() As Enums.FindSolutionResult
        Function FindSolution(ByVal notify As IUserNotify) As Enums.FindSolutionResult


#End Region

#Region "Refresh"

        Function Refresh() As Boolean

        Sub RefreshProperties()

        Function RefreshNotifies() As Boolean

#End Region

#Region "INFOs"

        ''' <summary>
        ''' This is the default property, so obj(owner) returns the infos for that owner.
        ''' </summary>
        Default ReadOnly Property Infos(ByVal item As Enums.TNotifyOwner) As DALDATOR.Core.Classes.TNotifyCollection

        ReadOnly Property Warnings(ByVal item As Enums.TNotifyOwner) As DALDATOR.Core.Classes.TNotifyCollection
        ReadOnly Property Errors(ByVal item As Enums.TNotifyOwner) As DALDATOR.Core.Classes.TNotifyCollection

        ''' <summary>
        ''' considerInfo defaults to False, so by default only warnings and errors affect the image
        ''' and the message.
        ''' </summary>
        ReadOnly Property StatusImage(Optional ByVal considerInfo As Boolean = False) As Bitmap
        ReadOnly Property StatusMessage(Optional ByVal considerInfo As Boolean = False) As String

#End Region

    End Interface
End Namespace
