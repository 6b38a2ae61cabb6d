' Carries a delegate together with the sender and argument it should be called with, plus a sync
' flag, while it waits in an events list until the sender's handle exists. Construction and
' disposal each write a debug line naming the delegate's method and the sender control, or
' "sender" when no control is found. Disposing clears the stored references, after which the
' properties return Nothing.
Imports System.ComponentModel

Namespace EventArgs
<DebuggerNonUserCode>
Public Class DALDATOREventDelegateArgs : Inherits System.EventArgs : Implements IDisposable

    ''' <summary>
    ''' The delegate must not be Nothing, since its method name is read for the debug message here.
    ''' </summary>
    Public Sub New(sender As Object, e As Object, [Delegate] As [Delegate], sync As Boolean)

        _sender = sender
        _Delegate = [Delegate]
        _e = e
        _sync = sync
        Dim ctl As Windows.Forms.Control = Classes.Basics.GetControl(sender)
        Dim name As String = "sender"
        If ctl IsNot Nothing Then name = ctl.Name

        ' Replace swaps every "sender" in the message, including the one in "AddressOf sender.",
        ' for the control's name.
        Classes.Debug.WriteLine(sender, ("New Delegate(AddressOf sender." + [Delegate].Method.Name + ") is added to events wait list. It will be executed as soon as the handle is created for sender.").Replace("sender", name))
    End Sub

    Private _Delegate As [Delegate]
    Public ReadOnly Property [Delegate] As [Delegate]
        Get
            Return _Delegate
        End Get
    End Property

    Private _e As Object
    Public ReadOnly Property e As Object
        Get
            Return _e
        End Get
    End Property

    Private _sender As Object
    Public ReadOnly Property sender As Object
        Get
            Return _sender
        End Get
    End Property

    Private _sync As Boolean
    Public ReadOnly Property sync As Boolean
        Get
            Return _sync
        End Get
    End Property

#Region "IDisposable Pattern"
    ' Private dispose flag, required by pattern
    Private _vIsDisposed As Boolean

    Public ReadOnly Property IsDisposed As Boolean
        <DebuggerNonUserCode()> _
        Get
            Return _vIsDisposed
        End Get
    End Property
    ' Protected implementation of Dispose pattern.
    Protected Overridable Overloads Sub Dispose(disposing As Boolean)
        ' A second Dispose returns here, so the removal message is logged only once.
        If _vIsDisposed Then Return

        If disposing Then
            Dim ctl As Windows.Forms.Control = Classes.Basics.GetControl(sender)
            Dim name As String = "sender"
            If ctl IsNot Nothing Then name = ctl.Name

            Classes.Debug.WriteLine(sender, ("The Delegate(AddressOf sender." + [Delegate].Method.Name + ") is removed from events wait list.").Replace("sender", name))

            ' free managed objects
            _Delegate = Nothing
            _e = Nothing
            _sender = Nothing
        End If

        _vIsDisposed = True
    End Sub

    ' Public Dispose method, free unmanaged and managed
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
End Namespace
