' InputTextBox keeps a committed Single value apart from the pending TempValue held by the base
' ValueTextBox. Typed input stays pending until Accept copies TempValue into the committed value,
' or Cancel copies the committed value back over TempValue. Accept raises _Accepting so handlers
' can veto, then SetValue raises _ValueChanged, then _Accepted follows. Both Accept and Cancel
' raise _EditEdit from a Finally block, so it fires even when nothing was pending. Enter, Escape
' and focus loss trigger Accept or Cancel only through four flags, and all four start False.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.Enums

Namespace Classes
    <DebuggerDisplay("{ToString}"), ToolboxBitmap("C:\DALDATOR\FrameWork\Core\Control\Resources\inputField16x16.png")>
    Public Class InputTextBox : Inherits ValueTextBox

        ''' <summary>
        ''' This is the committed value. It differs from TempValue while an edit is pending, and
        ''' AcceptRequired compares the two.
        ''' </summary>
        Private _value As Single

        ''' <summary>
        ''' Value = 0 goes through SetValue, so TempValue becomes 0 too. _value is already 0, so no
        ''' _ValueChanged is raised. Then all key and focus triggers are switched off.
        ''' </summary>
        Sub New()
            Value = 0
            ctrKeyEnterEscape()
        End Sub

        Private Sub InputTextBox__ValueChanged(sender As Object, e As System.EventArgs) Handles Me._ValueChanged
        End Sub

#Region "Accept /Cancel data input"

        Public Overridable Function Accept() As Boolean
            Try
                ' With nothing pending, for example Value 5 and TempValue 5, this returns False.
                ' The Finally block still raises _EditEdit with the Accept reason.
                If Not AcceptRequired Then Return False
                ' OnAccepting returns e.Accept. A handler that sets it False leaves TempValue
                ' pending and Value unchanged.
                If OnAccepting(New InputTextBoxAcceptingEventArgs(Me)) = False Then Return False
                SetValue(TempValue)
                OnAccepted(System.EventArgs.Empty)
                Return True
            Finally
                OnEditEdit(New InputTextBoxEditEndEventArgs(TextBoxInputEndEditReason.Accept))
            End Try
        End Function

        Public Overridable Function Cancel() As Boolean
            Try
                If Not AcceptRequired Then Return False
                ' This discards the typed value. For example, Value 5 and TempValue 7 leave
                ' TempValue 5, so AcceptRequired becomes False.
                SetTempValue(Value)
                OnCanceled(System.EventArgs.Empty)
                Return True
            Finally
                OnEditEdit(New InputTextBoxEditEndEventArgs(TextBoxInputEndEditReason.Cancel))
            End Try
        End Function

        Public Overridable Sub SetValue(value As Single)
            ' TempValue is always set, so a pending typed value is replaced even when the value is
            ' equal; an equal value then returns without a _ValueChanged.
            SetTempValue(value)
            ' The value is compared to the committed value before _value is written. With _value
            ' 5, SetValue(5) only resets TempValue and raises nothing.
            If _value = value Then Return
            ' _value copies TempValue rather than the argument, so the committed value is whatever
            ' SetTempValue stored.
            _value = TempValue
            OnValueChanged(System.EventArgs.Empty)
        End Sub

#End Region

#Region "RaiseEvents"
        Protected Overridable Function OnAccepting(ByVal e As InputTextBoxAcceptingEventArgs) As Object
            RaiseEvent _Accepting(Me, e)
            Return e.Accept
        End Function

        Public Event _Accepting(ByVal sender As Object, e As InputTextBoxAcceptingEventArgs)

        <DebuggerNonUserCode>
        Protected Overridable Sub OnValueChanged(e As System.EventArgs)
            RaiseEvent _ValueChanged(Me, e)
        End Sub
        Public Event _ValueChanged(sender As Object, e As System.EventArgs)

        <DebuggerNonUserCode>
        Protected Overridable Sub OnAccepted(e As System.EventArgs)
            RaiseEvent _Accepted(Me, e)
        End Sub
        Public Event _Accepted(sender As Object, e As System.EventArgs)

        <DebuggerNonUserCode>
        Protected Overridable Sub OnCanceled(e As System.EventArgs)
            RaiseEvent _Canceled(Me, e)
        End Sub
        Public Event _Canceled(sender As Object, e As System.EventArgs)

#End Region

#Region "Properties"
        <Category("inputProperties")>
        Public Overridable Property Value() As Single
            Get
                Return _value
            End Get
            Set(value As Single)
                SetValue(value)
            End Set
        End Property

        <Category("inputProperties")>
        Public Overridable ReadOnly Property AcceptRequired() As Boolean
            Get
                ' The comparison is exact on Single. For example, Value 5 and TempValue 7 gives
                ' True, which lets Accept and Cancel proceed.
                Return Value <> TempValue
            End Get
        End Property

        <Category("inputProperties")>
        Public Overridable ReadOnly Property ValueOnTrack() As Boolean
            Get
                ' This checks the committed Value against the base Range, not the pending
                ' TempValue.
                Return Range.Contains(Value)
            End Get
        End Property

        <Category("inputProperties")>
        Public Overridable ReadOnly Property ValueOutOfRange() As Boolean
            Get
                Return Not ValueOnTrack
            End Get
        End Property
#End Region

#Region "Return /Escape handling"
        ''' <summary>
        ''' The flags are set through the property setters. Each setter only clears its counterpart
        ''' when given True, so all four end up False here.
        ''' </summary>
        Friend Sub ctrKeyEnterEscape()
            AcceptOnEnter = False
            CancelOnEscape = False
            AcceptOnLostFocus = False
            CancelOnLostFocus = False
        End Sub

        Friend _acceptOnEnter As Boolean
        Friend _acceptOnLostFocus As Boolean
        Friend _cancelOnEscape As Boolean
        Friend _cancelOnLostFocus As Boolean

        Friend _ignoreBeep As Boolean

        ''' <summary>
        ''' _ignoreBeep records whether Enter or Escape was acted on. OnKeyPress then marks that
        ''' key's KeyPress as handled, and OnKeyUp clears the flag.
        ''' </summary>
        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            _ignoreBeep = False

            ' KeyData includes modifiers, so Shift+Enter or Ctrl+Escape matches neither case and
            ' is passed on untouched.
            Select Case e.KeyData
                Case Keys.Enter
                    _ignoreBeep = AcceptOnEnter
                    If _ignoreBeep Then Accept()
                Case Keys.Escape
                    _ignoreBeep = CancelOnEscape
                    If _ignoreBeep Then Cancel()
            End Select

            MyBase.OnKeyDown(e)
        End Sub

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            ' The KeyPress is handled only when the preceding KeyDown triggered Accept or Cancel.
            e.Handled = _ignoreBeep
            MyBase.OnKeyPress(e)
        End Sub

        Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
            MyBase.OnKeyUp(e)
            _ignoreBeep = False
        End Sub

        Protected Overrides Sub OnLostFocus(e As System.EventArgs)
            MyBase.OnLostFocus(e)
            ' The base handler runs first. Accept wins if both flags were somehow set, although
            ' the setters keep them exclusive.
            If AcceptOnLostFocus Then
                Accept()
            ElseIf CancelOnLostFocus Then
                Cancel()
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
            ' Accept-on-lost-focus and cancel-on-lost-focus exclude each other, so the later True
            ' setting wins.
            If value Then _cancelOnLostFocus = False
        End Sub

        Public Sub SetCancelOnLostFocus(value As Boolean)
            _cancelOnLostFocus = value
            If value Then _acceptOnLostFocus = False
        End Sub

        <DebuggerNonUserCode>
        Protected Overridable Sub OnEditEdit(ByVal e As InputTextBoxEditEndEventArgs)
            RaiseEvent _EditEdit(Me, e)
        End Sub
        Public Event _EditEdit(ByVal sender As Object, ByVal e As InputTextBoxEditEndEventArgs)

        ''' <summary>
        ''' These properties route through the Set methods, so the lost-focus exclusion holds
        ''' whichever way the flags are assigned.
        ''' </summary>
        Public Property AcceptOnEnter As Boolean
            Get
                Return _acceptOnEnter
            End Get
            Set(ByVal value As Boolean)
                SetAcceptOnEnter(value)
            End Set
        End Property

        Public Property AcceptOnLostFocus As Boolean
            Get
                Return _acceptOnLostFocus
            End Get
            Set(ByVal value As Boolean)
                SetAcceptOnLostFocus(value)
            End Set
        End Property

        Public Property CancelOnEscape As Boolean
            Get
                Return _cancelOnEscape
            End Get
            Set(ByVal value As Boolean)
                SetCancelOnEscape(value)
            End Set
        End Property

        Public Property CancelOnLostFocus As Boolean
            Get
                Return _cancelOnLostFocus
            End Get
            Set(ByVal value As Boolean)
                SetCancelOnLostFocus(value)
            End Set
        End Property
#End Region

    End Class

End Namespace
