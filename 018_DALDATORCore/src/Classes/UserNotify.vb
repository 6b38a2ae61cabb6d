' Provides an abstract base for user notices: subclasses supply the type, message, owner, Copy and
' the NotifyEnabled and FindSolution logic. The base adds display text, disposal, a free Tag slot
' and severity ordering. CompareTo reads only Type, so sorting a list of notices groups them by
' severity. ResumeWithNextNotifyOnFaultySolution lets a caller stop after a Faulty notice.
Option Strict On
Option Explicit On

Imports DALDATOR.Core.INTERFACEs
Namespace Classes
<System.Diagnostics.DebuggerNonUserCode()> _
<System.Diagnostics.DebuggerDisplay("{ToString}")> _
Partial Public MustInherit Class UserNotify
  Implements INTERFACEs.IUserNotify


  ''' <summary>
  ''' Set to True in the constructor.
  ''' </summary>
  Friend _canRunByFindSolution As Boolean
  Public Overrides Function ToString() As String
    ' Type is an enum, so its ToString gives the member name; a Warning with message "Disk full"
    ' displays as "Warning: Disk full".
    Return String.Format("{0}: {1}", Type.ToString, Message)
  End Function

  Public MustOverride Function NotifyEnabled(ByVal sender As Object) As Boolean Implements IUserNotify.NotifyEnabled
  Public MustOverride Sub FindSolution(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.NotifyFindSolutionEventArgs) Implements IUserNotify.FindSolution
  Public Sub New()
    _canRunByFindSolution = True
  End Sub

  Private _isDisposed As Boolean
  Public ReadOnly Property IsDisposed() As Boolean Implements INTERFACEs.IUserNotify.IsDisposed
    Get
      Return _isDisposed
    End Get
  End Property

  ''' <summary>
  ''' Tag is cleared only on the first disposing call, but later calls still mark the object as
  ''' disposed.
  ''' </summary>
  Protected Overridable Sub Dispose(ByVal disposing As Boolean)
    If Not _isDisposed Then
      If disposing Then Tag = Nothing
    End If
    ' This is set outside the If, so both the disposing and the non-disposing path mark the
    ' object, and IsDisposed stays True afterwards.
    _isDisposed = True
  End Sub

  Public Sub Dispose() Implements INTERFACEs.IUserNotify.Dispose
    ' This takes the disposing path so Tag is released; a subclass that overrides Dispose(Boolean)
    ' receives True here.
    Dispose(True)
    System.GC.SuppressFinalize(Me)
  End Sub

  Public Overridable ReadOnly Property InfluencedNodeArray() As Enums.TNotifyType() Implements INTERFACEs.IUserNotify.InfluencedNodeArray
    Get
      ' The default reports no influenced types, so callers must accept Nothing rather than an
      ' empty array.
      Return Nothing
    End Get
  End Property

  Protected _tag As Object
  Public Property Tag() As Object
    Get
      Return _tag
    End Get
    Set(ByVal value As Object)
      _tag = value
    End Set
  End Property

  ''' <summary>
  ''' Faulty notices return False, and every other type returns True.
  ''' </summary>
  Public Overridable ReadOnly Property ResumeWithNextNotifyOnFaultySolution() As Boolean
    Get
      Select Case Me.Type
        Case Enums.TNotifyType.Faulty : Return False
        Case Else : Return True
      End Select
    End Get
  End Property
  ''' <summary>
  ''' Ordering is Faulty &lt; Warning &lt; Info, so an ascending sort puts the most severe notices
  ''' first. Equal types compare as 0. Throws for objects that are not IUserNotify and for types
  ''' outside these three.
  ''' </summary>
  Public Function CompareTo(ByVal sender As Object) As Integer Implements System.IComparable.CompareTo
    ' TypeName gives the runtime class name of each side for the error message.
    If Not TypeOf sender Is IUserNotify Then Throw New System.ArgumentException(String.Format("Comparing object must be from type '{0}' and not from type '{1}'", TypeName(Me), TypeName(sender).ToString()))

    Const _EQUAL As Integer = 0
    Const _SMALLER_THAN As Integer = -1
    Const _GREATER_THAN As Integer = 1

    Dim obj As UserNotify = CType(sender, UserNotify)
    ' For example, with Me as Warning and the other as Info, both Faulty tests fail and the
    ' Warning test on Me returns -1, so the warning sorts first; with the two swapped, the Warning
    ' test on the other object returns 1.
    If Me.Type = obj.Type Then
      Return _EQUAL
    ElseIf Me.Type = Enums.TNotifyType.Faulty Then
      Return _SMALLER_THAN
    ElseIf obj.Type = Enums.TNotifyType.Faulty Then
      Return _GREATER_THAN

    ElseIf Me.Type = Enums.TNotifyType.Warning Then
      Return _SMALLER_THAN
    ElseIf obj.Type = Enums.TNotifyType.Warning Then
      Return _GREATER_THAN

    ElseIf Me.Type = Enums.TNotifyType.Info Then
      Return _SMALLER_THAN

    ElseIf obj.Type = Enums.TNotifyType.Info Then
      Return _GREATER_THAN

    Else
      Throw New Exception("ErrorProgramming ;(")
    End If
  End Function

  Public MustOverride Function Copy() As INTERFACEs.IUserNotify Implements INTERFACEs.IUserNotify.Copy

  Public MustOverride ReadOnly Property Owner() As Enums.TNotifyOwner Implements INTERFACEs.IUserNotify.Owner
  Public MustOverride ReadOnly Property Type() As Enums.TNotifyType Implements INTERFACEs.IUserNotify.Type
  Public MustOverride ReadOnly Property Message() As String Implements INTERFACEs.IUserNotify.Message
  Public MustOverride ReadOnly Property CanFindSolution() As Boolean Implements INTERFACEs.IUserNotify.CanFindSolution
  ''' <summary>
  ''' Both FindSolutionUses flags default to False and only change where a subclass overrides them.
  ''' </summary>
  Public Overridable ReadOnly Property FindSolutionUses__singleInstallation() As Boolean
    Get
      Return False
    End Get
  End Property
  Public Overridable ReadOnly Property FindSolutionUses__coreInstallation() As Boolean
    Get
      Return False
    End Get
  End Property


End Class
End Namespace
