' Adds a committed Value on top of the TempValue that ValueTextBox parses from the typed text. An
' edit stays pending while the two differ. Accept copies TempValue into Value once the _Accepting
' handlers have not vetoed it, and Cancel resets TempValue back to Value. Plain Enter, plain
' Escape and losing focus can trigger these calls, depending on four flags. Accept and Cancel each
' raise _EditEdit from a Finally block, giving the reason for the end of the edit.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.Enums

Namespace Classes
    <ToolboxBitmap("C:\DALDATOR\FrameWork\Core\Control\Resources\inputField16x16.png")> _
    <DebuggerDisplay("{ToString}")> _
    Public Class InputTextBox
        Inherits ValueTextBox

        ''' <summary>
        ''' Committed value. It differs from the inherited TempValue only while an edit is pending,
        ''' which is exactly what AcceptRequired tests.
        ''' </summary>
        Private _value As Single
        ''' <summary>
        ''' Behaviour flags read by the key and focus handlers. Set them through the Set methods or
        ''' properties so the two lost-focus flags stay mutually exclusive.
        ''' </summary>
        Friend _acceptOnEnter As Boolean
        Friend _acceptOnLostFocus As Boolean
        Friend _cancelOnEscape As Boolean
        Friend _cancelOnLostFocus As Boolean
        ''' <summary>
        ''' True from KeyDown to KeyUp when Enter or Escape was acted on. OnKeyPress uses it to mark
        ''' the matching character as handled.
        ''' </summary>
        Friend _ignoreBeep As Boolean

        'Event-Delegates
        Public Event _Accepting(ByVal sender As Object, ByVal e As InputTextBoxAcceptingEventArgs)
        ''' <summary>
        ''' Raised only by SetValue, and only when the incoming value differs from the stored one.
        ''' </summary>
        Public Event _ValueChanged(sender As Object, e As System.EventArgs)
        Public Event _Accepted(sender As Object, e As System.EventArgs)
        Public Event _Canceled(sender As Object, e As System.EventArgs)
        Public Event _EditEdit(sender As Object, e As InputTextBoxEditEndEventArgs)


        ''' <summary>
        ''' Value = 0 runs SetValue, which also sets TempValue to 0. All four triggers are then
        ''' switched off, so Accept and Cancel run only when called directly or enabled later.
        ''' </summary>
        Public Sub New()
            MyBase.New()

            'Init State
            Me.Value = 0
            ctrKeyEnterEscape()
        End Sub

        Private Sub InputTextBox__ValueChanged(sender As Object, e As System.EventArgs) Handles Me._ValueChanged

        End Sub

        ''' <summary>
        ''' Commits the pending edit. It returns False only when an _Accepting handler cancels, and
        ''' in that case the typed value is discarded.
        ''' </summary>
        Public Overridable Function Accept() As Boolean
            Dim eve As InputTextBoxAcceptingEventArgs
            Try
                ' With nothing pending, it returns True without raising _Accepting or _Accepted.
                ' The Finally still raises _EditEdit.
                If (Me.AcceptRequired = False) Then Return True
                eve = OnAccepting(New InputTextBoxAcceptingEventArgs(Me))
                ' Veto: TempValue is reset to the committed Value, whose change event rewrites the
                ' text, so the typed value is lost.
                If (eve.Cancel) Then
                    SetTempValue(Me.Value)
                    Return False
                End If
                ' SetValue copies the already rounded TempValue into the committed value and may
                ' raise _ValueChanged. _Accepted is raised after that.
                SetValue(Me.TempValue)
                OnAccepted(System.EventArgs.Empty)
                Return True
            Finally
                ' Runs on every path: the early return, a veto and a commit.
                OnEditEdit(New InputTextBoxEditEndEventArgs(TextBoxInputEndEditReason.Accept))
            End Try
        End Function

        Public Overridable Function Cancel() As Boolean
            Try
                ' Returns False and raises no _Canceled when there is nothing to cancel. _EditEdit
                ' is still raised.
                If (Me.AcceptRequired = False) Then Return False
                SetTempValue(Me.Value)
                OnCanceled(System.EventArgs.Empty)
                Return True
            Finally
                OnEditEdit(New InputTextBoxEditEndEventArgs(TextBoxInputEndEditReason.Cancel))
            End Try
        End Function

        Public Overridable Sub SetValue(ByVal value As Single)
            Me.SetTempValue(value)
            ' The raw argument is compared with _value, but TempValue is what gets stored, so the
            ' committed value always carries the rounding applied by SetTempValue.
            If (_value = value) Then Return
            _value = Me.TempValue
            OnValueChanged(System.EventArgs.Empty)
        End Sub

        '################################################################################
        'Events on Methods #############################################################
        '################################################################################

        Protected Overridable Function OnAccepting(e As InputTextBoxAcceptingEventArgs) As InputTextBoxAcceptingEventArgs
            ' Handlers may set e.Cancel. The same object is returned so Accept can read their
            ' verdict.
            RaiseEvent _Accepting(Me, e)
            Return e
        End Function

        <DebuggerNonUserCode()> _
        Protected Overridable Sub OnValueChanged(e As System.EventArgs)
            RaiseEvent _ValueChanged(Me, e)
        End Sub

        <DebuggerNonUserCode()> _
        Protected Overridable Sub OnAccepted(e As System.EventArgs)
            RaiseEvent _Accepted(Me, e)
        End Sub

        <DebuggerNonUserCode()> _
        Protected Overridable Sub OnCanceled(e As System.EventArgs)
            RaiseEvent _Canceled(Me, e)
        End Sub

        '################################################################################
        'Properties ####################################################################
        '################################################################################

        <Category("inputProperties")> _
        Public Overridable Property Value() As Single
            Get
                Return _value
            End Get
            Set(value As Single)
                SetValue(value)
            End Set
        End Property

        <Category("inputProperties")> _
        Public ReadOnly Overridable Property AcceptRequired() As Boolean
            Get
                ' A pending, uncommitted edit exists exactly when these differ.
                Return (Me.Value <> Me.TempValue)
            End Get
        End Property

        <Category("inputProperties")> _
        Public ReadOnly Overridable Property ValueOnTrack() As Boolean
            Get
                ' Checks the committed Value. TempValueOnTrack covers the value being typed.
                Return Me.Range.Contains(Value)
            End Get
        End Property

        <Category("inputProperties")> _
        Public ReadOnly Overridable Property ValueOutOfRange() As Boolean
            Get
                Return Not ValueOnTrack
            End Get
        End Property

        '################################################################################
        'Handle Key Enter, Escape and Tab ##############################################
        '################################################################################

        Friend Sub ctrKeyEnterEscape()
            AcceptOnEnter = False
            CancelOnEscape = False
            AcceptOnLostFocus = False
            CancelOnLostFocus = False
        End Sub

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            _ignoreBeep = False
            ' KeyData includes modifier keys, so Shift+Enter or Ctrl+Escape match neither case.
            Select Case e.KeyData
                Case Keys.Enter
                    ' The flag ends up true only if the matching option enabled the action, so a
                    ' disabled Enter behaves like an ordinary key.
                    _ignoreBeep = Me.AcceptOnEnter
                    If (_ignoreBeep) Then Me.Accept()
                Case Keys.Escape
                    _ignoreBeep = Me.CancelOnEscape
                    If (_ignoreBeep) Then Me.Cancel()
            End Select
            ' Accept or Cancel has already run before the base raises KeyDown, so KeyDown handlers
            ' see the committed or reverted state.
            MyBase.OnKeyDown(e)
        End Sub

        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            ' Marks the character produced by an Enter or Escape that was acted on as handled, so
            ' the base text box does not process it.
            e.Handled = _ignoreBeep
            MyBase.OnKeyPress(e)
        End Sub

        Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
            MyBase.OnKeyUp(e)
            ' Reset after the base call so the flag cannot carry over to the next key.
            _ignoreBeep = False
        End Sub

        Protected Overrides Sub OnLostFocus(e As System.EventArgs)
            ' The base raises LostFocus first, and ValueTextBox reformats the text from TempValue
            ' before the accept or cancel below.
            MyBase.OnLostFocus(e)
            ' Accept is checked first, although the setters never leave both flags set.
            If (Me.AcceptOnLostFocus) Then
                Me.Accept()
            ElseIf (Me.CancelOnLostFocus) Then
                Me.Cancel()
            End If
        End Sub

        Public Sub SetAcceptOnEnter(value As Boolean)
            _acceptOnEnter = value
        End Sub

        Public Sub SetCancelOnEscape(value As Boolean)
            _cancelOnEscape = value
        End Sub

        Public Sub SetAcceptOnLostFocus(value As Boolean)
            _acceptOnLostFocus = value
            ' Turning one lost-focus action on clears the other, so at most one is active.
            If (value) Then _cancelOnLostFocus = False
        End Sub

        Public Sub SetCancelOnLostFocus(value As Boolean)
            _cancelOnLostFocus = value
            ' Mirror of SetAcceptOnLostFocus: enabling cancel-on-lost-focus clears
            ' accept-on-lost-focus.
            If (value) Then _acceptOnLostFocus = False
        End Sub

        <DebuggerNonUserCode()> _
        Protected Overridable Sub OnEditEdit(e As InputTextBoxEditEndEventArgs)
            RaiseEvent _EditEdit(Me, e)
        End Sub

        Public Property AcceptOnEnter As Boolean
            Get
                Return _acceptOnEnter
            End Get
            Set(value As Boolean)
                Me.SetAcceptOnEnter(value)
            End Set
        End Property

        Public Property AcceptOnLostFocus As Boolean
            Get
                Return _acceptOnLostFocus
            End Get
            Set(value As Boolean)
                Me.SetAcceptOnLostFocus(value)
            End Set
        End Property

        Public Property CancelOnEscape As Boolean
            Get
                Return _cancelOnEscape
            End Get
            Set(value As Boolean)
                Me.SetCancelOnEscape(value)
            End Set
        End Property

        Public Property CancelOnLostFocus As Boolean
            Get
                Return _cancelOnLostFocus
            End Get
            Set(value As Boolean)
                Me.SetCancelOnLostFocus(value)
            End Set
        End Property

    End Class
End Namespace
