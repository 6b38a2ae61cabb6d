' Describes a user notification with an owner, a type and a message. It can say whether it is
' enabled for a given sender, copy itself and, when CanFindSolution is set, run a solution through
' FindSolution. IComparable lets notifications be sorted.
Namespace INTERFACEs
    Public Interface IUserNotify : Inherits IDisposableEx, IComparable

#Region "NotifyEnabled"

        Function NotifyEnabled(ByVal sender As Object) As Boolean

#End Region

#Region "Solution"

        ' Allways Required by UserNotify Base Class

        Sub FindSolution(ByVal sender As Object, ByVal e As EventArgs.NotifyFindSolutionEventArgs)

#End Region

        Function Copy() As IUserNotify

        ReadOnly Property Owner() As Enums.TNotifyOwner
        ReadOnly Property Type() As Enums.TNotifyType
        ReadOnly Property Message() As String
        ReadOnly Property CanFindSolution() As Boolean
        ReadOnly Property InfluencedNodeArray() As Enums.TNotifyType()
    End Interface
End Namespace
