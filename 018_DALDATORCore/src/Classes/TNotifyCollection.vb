' Holds user notifications and answers, for a given IT object, whether any notification it
' supports offers a solution. Both lookup properties scan a snapshot made by Copy. Each item must
' be in T.SupportedNotifies and have CanFindSolution set. The default property also requires the
' item to be enabled for T.
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
<DebuggerDisplay("{ToString}")> Public Class TNotifyCollection
    Inherits System.Collections.Generic.List(Of IUserNotify)

    Public Overrides Function ToString() As String
        Return String.Format("Count={0}", Me.Count)
    End Function

    ''' <summary>
    ''' Forwards to the UserNotify overload through a cast. Membership in both overloads is by
    ''' reference identity, not by equality.
    ''' </summary>
    Public Overridable Function Contains(ByVal notifyData As IUserNotify) As Boolean
        Return Contains(CType(notifyData, UserNotify))
    End Function

    Public Overridable Function Contains(ByVal notifyData As UserNotify) As Boolean
        For i As Integer = 0 To Me.Count - 1
            Dim check As IUserNotify = Item(i)
            If check Is notifyData Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Returns a new list holding the same item references. If AddRange throws, an empty list is
    ''' returned instead of the error.
    ''' </summary>
    Public Function Copy() As TNotifyCollection
        Dim l As New TNotifyCollection
        Try
            l.AddRange(Me)

        Catch ex As Exception
            l.Clear()
        End Try
        Return l
    End Function

    ''' <summary>
    ''' Liefert True wenn Fehler vorhanden sind bei denen die OP vorschläge verfügbar sind
    ''' </summary>
    Default Public ReadOnly Property FindSolutionRequired(ByVal T As IT) As Boolean
        Get
            ' A T that is Nothing, disposed, or has a missing or empty supported set answers False
            ' before any scan.
            If T Is Nothing Then Return False
            If T.IsDisposed Then Return False
            If T.SupportedNotifies Is Nothing Then Return False
            If T.SupportedNotifies.Count = 0 Then Return False
            Dim c As TNotifyCollection = Copy()
            For Each item As IUserNotify In c
                If T.SupportedNotifies.Contains(item) Then
                    If item.CanFindSolution Then
                        If item.NotifyEnabled(T) Then Return True
                    End If
                End If
            Next

            Return False
        End Get

    End Property

    ''' <summary>
    ''' Same scan as the default property but without NotifyEnabled, so this can be True while
    ''' FindSolutionRequired is False.
    ''' </summary>
    Public ReadOnly Property CanFindSolution(ByVal T As IT) As Boolean
        Get
            If T Is Nothing Then Return False
            If T.IsDisposed Then Return False
            If T.SupportedNotifies Is Nothing Then Return False
            If T.SupportedNotifies.Count = 0 Then Return False
            Dim c As TNotifyCollection = Copy()
            For Each item As IUserNotify In c
                If T.SupportedNotifies.Contains(item) Then
                    If item.CanFindSolution Then
                        Return True

                    End If
                End If
            Next
            Return False
        End Get
    End Property

End Class
End Namespace
