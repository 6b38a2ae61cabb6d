' Bundles a sender, an event argument object, a delegate and a sync flag so that a call can be
' held and run later. The constructor and Dispose each log a debug line naming the sender's
' control. Dispose drops the three references once, and the IsDisposed flag lets holders tell a
' spent entry from a live one.
Imports System.Windows.Forms
Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.Enums


Namespace EventArgs

    ''' <summary>
    ''' To delegate methode of events that are not created on the UI-Threat.
    ''' </summary>
    <Diagnostics.DebuggerNonUserCode()> _
    Public Class DALDATOREventDelegateArgs
        Inherits System.EventArgs
        Implements IDisposable

        Private _Delegate As [Delegate]
        Private _e As Object
        Private _sender As Object
        ''' <summary>
        ''' Only stored and returned here; whoever runs the delegate decides what True means.
        ''' </summary>
        Private _sync As Boolean
        Private _vIsDisposed As Boolean

        ''' <summary>
        ''' The delegate must not be Nothing, because its Method.Name is read to build the log text.
        ''' </summary>
        Public Sub New(ByVal sender As Object, ByVal e As Object, ByVal [Delegate] As [Delegate], ByVal sync As Boolean)
            _sender = sender
            _Delegate = [Delegate]
            _e = e
            _sync = sync
            Dim ctr As Control = Basics.GetControl(sender)
            Dim txt As String = "sender"
            If ctr IsNot Nothing Then txt = ctr.Name
            ' Replace swaps every occurrence of "sender" in the text for the control name, so a
            ' control named Panel1 and a method OnLoad give "AddressOf Panel1.OnLoad". With no
            ' control found, the word stays "sender".
            Classes.Debug.WriteLine(sender, ("New Delegate(AddressOf sender." & [Delegate].Method.Name & ") is added to events wait list. It will be executed as soon as the handle is created for sender.").Replace("sender", txt))
        End Sub

        Public ReadOnly Property [Delegate]() As [Delegate]
            Get
                Return _Delegate
            End Get
        End Property

        Public ReadOnly Property e() As Object
            Get
                Return _e
            End Get
        End Property


        Public ReadOnly Property sender() As Object
            Get
                Return _sender
            End Get
        End Property


        Public ReadOnly Property sync() As Boolean
            Get
                Return _sync
            End Get
        End Property

#Region " IDisposable Support "
        Public ReadOnly Property IsDisposed() As Boolean
            <Diagnostics.DebuggerNonUserCode()> _
            Get
                Return _vIsDisposed
            End Get
        End Property

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not _vIsDisposed Then
                If disposing Then
                    Dim ctr As Control = Basics.GetControl(sender)
                    Dim txt As String = "sender"
                    If ctr IsNot Nothing Then txt = ctr.Name
                    ' The log reads the delegate before the next line clears it; clearing it first
                    ' would make Method.Name fail on Nothing.
                    Classes.Debug.WriteLine(sender, ("The Delegate(AddressOf sender." & [Delegate].Method.Name & ") is removed from events wait list.").Replace("sender", txt))
                    _Delegate = Nothing
                    _e = Nothing
                    _sender = Nothing
                End If
            End If
            ' Set outside the disposing check, so a second call skips both the cleanup and the
            ' log.
            _vIsDisposed = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change  code.  Put cleanup code  in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region


    End Class


End Namespace
