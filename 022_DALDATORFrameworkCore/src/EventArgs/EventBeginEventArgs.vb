' Event data carrying a cancel flag that starts False in the constructor, can be changed only
' through SetCancel and is read back through Cancel.
Option Explicit On

Namespace EventArgs

  <DebuggerNonUserCode()> _
  Public Class EventBeginEventArgs
    Inherits System.EventArgs

    Private _vCancel As Boolean

    Public Sub New()
      SetCancel(False)
    End Sub

    ''' <summary>
    ''' set cancel value
    ''' </summary>
    Public Sub SetCancel(ByVal value As Boolean)
      _vCancel = value
    End Sub

    ''' <summary>
    ''' Cancel
    ''' </summary>
    Public ReadOnly Property Cancel() As Boolean
      Get
        Return _vCancel
      End Get
    End Property

  End Class

End Namespace
