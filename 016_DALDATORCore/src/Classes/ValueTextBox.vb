' Turns a text box into a numeric entry field. As the text changes, it is filtered and normalised,
' then parsed into TempValue. TempValue is written back as formatted text when it is set and when
' focus changes. Digits picks the mode: a negative value means free text, 0 means integers, and 1
' or 2 mean fixed decimals. Parsing and formatting run in opposite directions, so each one
' detaches the handler that would start the other before it writes. Range feeds the default
' tooltip and the in-range checks.
Option Strict On
Option Explicit On


Imports System.Threading
Imports System.ComponentModel
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Enums

Namespace Classes
    <DebuggerDisplay("{ToString}")> _
    <ToolboxBitmap("C:\DALDATOR\FrameWork\Core\Control\Resources\inputField16x16.png")> _
    Public Class ValueTextBox
        Inherits MarkTextBox


        ''' <summary>
        ''' Value parsed from the text. SetTempValue passes it through ccSingle before storing it.
        ''' </summary>
        Private _TempValue As Single
        Private _digits As Integer
        ''' <summary>
        ''' Holds CInt of a Boolean, so True is stored as -1 and CBool turns any non-zero value back
        ''' into True. It starts at 0 (False) until the constructor changes it.
        ''' </summary>
        Private _minusAllowed As Integer
        Private _inputMode As TextBoxInputMode
        Private _range As RangeF

        Private _showToolTip As Boolean
        Private _toolTipText As String
        Private _toolTip As ToolTip

        ''' <summary>
        ''' Last KeyDown arguments. setStateText__OnTextChanged consumes them once to recognise a
        ''' Delete key.
        ''' </summary>
        Private _e As KeyEventArgs

        'Event-Delegates
        Public Event _TempValueChanged(sender As Object, e As System.EventArgs)
        Public Event _InputModeChanged(sender As Object, e As System.EventArgs)
        Public Event _RangeChanged(sender As Object, e As System.EventArgs)
        Public Event _DigitsChanged(sender As Object, e As System.EventArgs)
        Public Event _MinusAllowedChanged(sender As Object, e As System.EventArgs)

        ''' <summary>
        ''' The first two calls filter the current text and switch to one-decimal mode. The tooltip
        ''' object is then created before the tooltip setters refresh it.
        ''' </summary>
        Public Sub New()
            MyBase.New()

            'Init State
            SetMinusAllowed(True)
            SetDigits(1)

            Basics.InitToolTip(_toolTip)
            SetShowToolTip(True)
            SetToolTipText("")
        End Sub

        Private Sub TextBox_TextChanged(sender As Object, e As System.EventArgs) Handles Me.TextChanged
            ' While focused, the filter is deferred. The pool thread lands in
            ' setStateText__OnTextChanged_Method, where InvokeRequired is true, so the work is
            ' marshalled back to the UI thread once that thread processes messages again.
            If (Me.Focused) Then
                ThreadPool.QueueUserWorkItem(Sub() setStateText__OnTextChanged_Method)
            Else
                Me.setStateText__OnTextChanged_Method()
            End If
        End Sub

        Private Sub ValueTextBox__TempValueChanged(sender As Object, e As System.EventArgs) Handles Me._TempValueChanged
            ' A TempValue set from outside, or by SetRange, rewrites the text. setStateTempValue
            ' detaches this handler so parsing typed text never reformats what the user is typing.
            Me.setStateText__TempValue()
        End Sub

        Private Sub ValueTextBox_GotFocus(sender As Object, e As System.EventArgs) Handles Me.GotFocus
            ' Entering and leaving the field both normalise the display to the DblFormat form of
            ' TempValue.
            Me.setStateText__TempValue()
        End Sub

        Private Sub ValueTextBox_LostFocus(sender As Object, e As System.EventArgs) Handles Me.LostFocus
            Me.setStateText__TempValue()
        End Sub

        Private Sub ValueTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
            ' Stored for the deferred text filter, which reads and clears it.
            _e = e
        End Sub

        <DebuggerNonUserCode()> _
        Protected Overridable Sub OnTempValueChanged(e As System.EventArgs)
            RaiseEvent _TempValueChanged(Me, e)
        End Sub
        <DebuggerNonUserCode()> _
        Protected Overridable Sub OnInputModeChanged(e As System.EventArgs)
            RaiseEvent _InputModeChanged(Me, e)
        End Sub
        <DebuggerNonUserCode()> _
        Protected Overridable Sub OnRangeChanged(e As System.EventArgs)
            RaiseEvent _RangeChanged(Me, e)
        End Sub
        <DebuggerNonUserCode()> _
        Protected Overridable Sub OnDigitsChanged(e As System.EventArgs)
            RaiseEvent _DigitsChanged(Me, e)
        End Sub
        <DebuggerNonUserCode()> _
        Protected Overridable Sub OnMinusAllowedChanged(e As System.EventArgs)
            RaiseEvent _MinusAllowedChanged(Me, e)
        End Sub

        '################################################################################
        'State #########################################################################
        '################################################################################

        Private Sub setStateText__OnTextChanged_Method()
            If (InvokeRequired) Then
                Try
                    ' Exceptions thrown while invoking on the UI thread are passed to
                    ' Basics.HandleException instead of surfacing on the pool thread.
                    Invoke(New ThreadStart(AddressOf setStateText__OnTextChanged))
                Catch ex As Exception
                    Basics.HandleException(Me, ex)
                End Try
            Else
                setStateText__OnTextChanged()
            End If
        End Sub

        Private Sub setStateText__TempValue()
            Try
                ' Detached so writing the formatted text does not start the text filter again.
                RemoveHandler TextChanged, AddressOf TextBox_TextChanged
                If (Digits < 0) Then
                    ' Text mode keeps the typed text as it is.
                    Return
                Else
                    ' With Digits 2 the format is "0.00", so a TempValue of 3.14159 is shown
                    ' rounded to two decimals.
                    MyBase.Text = TempValue.ToString(DblFormat)
                End If
            Finally
                AddHandler TextChanged, AddressOf TextBox_TextChanged
            End Try
        End Sub

        ''' <summary>
        ''' Validates the current text. Characters are removed from the end until the text parses
        ''' for the current mode or is an allowed partial entry. The result is written back, and the
        ''' Finally then reparses TempValue.
        ''' </summary>
        Private Sub setStateText__OnTextChanged()
            Dim e As KeyEventArgs
            ' Returns before the Try, so in text mode the handler is not detached and TempValue is
            ' not reparsed.
            If (Digits < 0) Then Return
            Try
                e = _e
                ' Consumed once, so a stale Delete cannot affect a later change.
                _e = Nothing

                Dim positionBefore As Integer = SelectionStart
                RemoveHandler TextChanged, AddressOf TextBox_TextChanged
                Dim text As String = MyBase.Text
                Dim dot As String = Basics.GetCommaString

                ' Both '.' and ',' are mapped to the separator string from Basics.GetCommaString,
                ' so either key enters a decimal separator.
                If (text.Contains(".") OrElse text.Contains(",")) Then
                    text = text.Replace(".", dot)
                    text = text.Replace(",", dot)
                End If

                ' TrimStart removes every leading minus sign when minus is not allowed.
                If (MinusAllowed = False AndAlso text.StartsWith("-")) Then text = text.TrimStart("-"c)
' Also the target of the trimming loop. When the box is not focused, a trailing separator stops
' processing without writing MyBase.Text, but the Finally still re-attaches the handler and
' reparses.
MinusOK:        If (Me.Focused = False AndAlso text.EndsWith(dot)) Then Return
SCDOk:          If (Digits < 0) Then GoTo Ok
                ' Integer mode: the whole text must parse as an Integer.
                If (Digits = 0) Then
                    Dim value As Integer
                    If (Integer.TryParse(text, value)) Then
                        GoTo Ok
                    End If
                End If
                If (Digits > 0) Then
                    Dim value As Single
                    If (Single.TryParse(text, value)) Then
                        ' Text that parses can still carry too many decimals. For example,
                        ' "12.345" with Digits 2 counts 3 and is cut to "12.34".
                        Dim digitsAfterColon As Integer = getDigitsFromString(text)
                        If (digitsAfterColon > Digits) Then GoTo RemoveOneCharFromTextOutOfMyBase
                        GoTo Ok
                    End If
                End If
                ' Partial entries are kept even when they do not parse, so the user can start with
                ' a minus or clear the field.
                Select Case text
                    Case ""
                        GoTo Ok
                    Case "-"
                        GoTo Ok
                    Case "0"
                        GoTo Ok
                End Select
RemoveOneCharFromTextOutOfMyBase:
                ' Drops the last character and revalidates from MinusOK, repeating until the text
                ' is acceptable. For example, "12a" in integer mode becomes "12". The beep sounds
                ' only while focused.
                text = Mid(text, 1, text.Length - 1)
                If (Me.Focused) Then My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Beep)
                GoTo MinusOK
Ok:
                ' Written with the handler detached, so this write does not start another pass.
                MyBase.Text = text

                If (Me.Focused) Then
                    ' After a Delete key the caret stays where the text box put it. Any other
                    ' change moves it to the end of the text.
                    If (e IsNot Nothing AndAlso e.KeyData = Keys.Delete) Then Exit Try
                    If (1 = 0) Then
                        SelectionStart = positionBefore
                    Else
                        SelectionStart = text.Length
                    End If
                End If
            Finally
                AddHandler TextChanged, AddressOf TextBox_TextChanged
                ' Runs on every path through the Try, including the early return at MinusOK. The
                ' handler is re-attached first, then TempValue is parsed from the final text.
                setStateTempValue()
            End Try
        End Sub

        ''' <summary>
        ''' Counts the characters after the first separator. For example, "12,5" with a comma
        ''' separator gives 4 - 3 = 1. Text without a separator gives -1.
        ''' </summary>
        Private Function getDigitsFromString(str As String) As Integer
            Dim pos As Integer
            pos = str.IndexOf(Basics.GetCommaString)
            If (pos = -1) Then
                Return -1
            Else
                Return (str.Length - (pos + 1))
            End If
        End Function

        Private Sub setStateTempValue()
            Try
                ' Detached so a TempValue that changed from typing does not rewrite the text under
                ' the user.
                RemoveHandler _TempValueChanged, AddressOf ValueTextBox__TempValueChanged
                If (Digits < 0) Then
                    ' Free-text mode keeps TempValue at 0.
                    SetTempValue(0)
                    Return
                End If
                Dim value As Single = 0
                ' Text that does not parse, such as "" or "-", gives 0.
                If (Single.TryParse(Me.Text, value)) Then
                    value = ccSingle(value)
                Else
                    value = 0
                End If
                SetTempValue(value)
            Finally
                AddHandler _TempValueChanged, AddressOf ValueTextBox__TempValueChanged
            End Try
        End Sub

        Private Sub setStateToolTip()
            If (ShowToolTip) Then
                If (String.IsNullOrEmpty(ToolTipText)) Then
                    ' With no custom text, the tooltip shows the range bounds.
                    _toolTip.SetToolTip(Me, String.Format("Min={0}, Max={1}", Range.Min, Range.Max))
                Else
                    _toolTip.SetToolTip(Me, ToolTipText)
                End If
            Else
                ' RemoveAll clears every tooltip registered on this ToolTip instance.
                _toolTip.RemoveAll()
            End If
        End Sub

        '################################################################################
        'Helper ########################################################################
        '################################################################################

        Friend Function ccSingle(sng As Single) As Single
            Dim strDigits As Integer

            ' Counts the decimals in the number's default text and rounds only when there are more
            ' than Digits. It rounds by formatting with DblFormat and parsing back with CSng, so
            ' Digits 1 turns 2.46 into 2.5. A number whose text has no separator counts -1 and is
            ' returned unchanged.
            strDigits = getDigitsFromString(sng.ToString)

            If (strDigits > Me.Digits) Then sng = CSng(sng.ToString(DblFormat))
            Return sng
        End Function

        '################################################################################
        'Setter ########################################################################
        '################################################################################

        Public Overridable Sub SetTempValue(value As Single)
            ' The raw argument is compared before rounding. The stored value and the event always
            ' use the rounded number.
            If (_TempValue = value) Then Return
            _TempValue = ccSingle(value)
            OnTempValueChanged(System.EventArgs.Empty)
        End Sub

        Public Overridable Sub SetDigits(value As Integer)
            ' Skips only if both the field and the effective Digits already match, since the
            ' getter derives Digits from InputMode.
            If (_digits = value AndAlso Digits = value) Then Return
            ' Values above 2 are refused with an exception. Negative values select text mode.
            If (value > 2) Then Throw New Exception("The function Single.ToParse(string, out) returns maximum 2 digits")
            _digits = value

            ' The sign of the value picks the mode. SetInputMode returns early if the mode is
            ' unchanged, so the refresh below also runs here.
            Select Case _digits
                Case Is < 0
                    SetInputMode(TextBoxInputMode.Txt)
                Case 0
                    SetInputMode(TextBoxInputMode.Int)
                Case Is > 0
                    SetInputMode(TextBoxInputMode.Sng)
            End Select

            ' Reparses the existing text first, then rewrites it from the result, so the text is
            ' reinterpreted and reformatted for the new Digits.
            setStateTempValue()
            setStateText__TempValue()
            OnDigitsChanged(System.EventArgs.Empty)
        End Sub

        Public Overridable Sub SetMinusAllowed(value As Boolean)
            ' CInt(True) is -1, matching the value stored in _minusAllowed.
            If (_minusAllowed = CInt(value)) Then Return
            _minusAllowed = CInt(value)
            ' Refilters at once, so a leading minus disappears as soon as minus is disallowed.
            setStateText__OnTextChanged()
            OnMinusAllowedChanged(System.EventArgs.Empty)
        End Sub

        Public Overridable Sub SetInputMode(value As TextBoxInputMode)
            If (_inputMode = value) Then Return
            _inputMode = value
            setStateTempValue()
            setStateText__TempValue()
            OnInputModeChanged(System.EventArgs.Empty)
        End Sub

        Public Overridable Sub SetRange(value As RangeF)
            ' Uses the equality operator of RangeF.
            If (_range = value) Then Return
            _range = value
            setStateToolTip()
            ' Raising TextChanged runs the filter and parse path, and raising _TempValueChanged
            ' rewrites the text, so the display is refreshed for the new range.
            OnTextChanged(System.EventArgs.Empty)
            OnTempValueChanged(System.EventArgs.Empty)
            OnRangeChanged(System.EventArgs.Empty)
        End Sub

        Public Overridable Sub SetShowToolTip(value As Boolean)
            If (_showToolTip = value) Then Return
            _showToolTip = value
            setStateToolTip()
        End Sub

        Public Overridable Sub SetToolTipText(value As String)
            If (_toolTipText = value) Then Return
            _toolTipText = value
            setStateToolTip()
        End Sub

        '################################################################################
        'Properties ####################################################################
        '################################################################################

        <Category("inputProperties")> _
        Public Overridable Property TempValue() As Single
            Get
                Return _TempValue
            End Get
            Set(value As Single)
                SetTempValue(value)
            End Set
        End Property

        <Category("inputProperties")> _
        Public Overridable Property Digits() As Integer
            Get
                ' Derived from InputMode rather than read from _digits: Txt gives -1, Int gives 0,
                ' and Sng gives at least 1. Setting InputMode to Sng while _digits is 0 therefore
                ' yields 1.
                Select Case InputMode
                    Case TextBoxInputMode.Txt
                        Return -1
                    Case TextBoxInputMode.Int
                        Return 0
                    Case Else
                        Return If(_digits < 1, 1, _digits)
                End Select
            End Get
            Set(value As Integer)
                SetDigits(value)
            End Set
        End Property

        <Category("inputProperties")> _
        Public Overridable ReadOnly Property DblFormat As String
            Get
                ' Text mode gives "", integer mode gives "0", and otherwise the format is "0."
                ' plus Digits zeros, so Digits 2 gives "0.00".
                If (Digits < 0) Then Return ""
                If (Digits = 0) Then Return "0"
                Dim ret As String = "0."
                For i As Integer = 1 To Digits
                    ret &= "0"
                Next
                Return ret
            End Get
        End Property

        <Category("inputProperties")> _
        Public Overridable Property MinusAllowed() As Boolean
            Get
                Return CBool(_minusAllowed)
            End Get
            Set(value As Boolean)
                SetMinusAllowed(value)
            End Set
        End Property

        <Category("inputProperties")> _
        Public Overridable Property InputMode() As TextBoxInputMode
            Get
                Return _inputMode
            End Get
            Set(value As TextBoxInputMode)
                SetInputMode(value)
            End Set
        End Property

        <Category("inputProperties")> _
        Public Overridable Property Range() As RangeF
            Get
                Return _range
            End Get
            Set(value As RangeF)
                SetRange(value)
            End Set
        End Property

        <Category("inputProperties")> _
        Public ReadOnly Overridable Property TempValueOnTrack() As Boolean
            Get
                ' Tests the value being typed. ValueOnTrack in InputTextBox tests the committed
                ' one.
                Return _range.Contains(TempValue)
            End Get
        End Property

        <Category("inputProperties")> _
        Public ReadOnly Overridable Property TempValueOutOfRange() As Boolean
            Get
                Return Not TempValueOnTrack
            End Get
        End Property

        <Category("inputProperties")> _
        Public Overridable Property ShowToolTip() As Boolean
            Get
                Return _showToolTip
            End Get
            Set(value As Boolean)
                SetShowToolTip(value)
            End Set
        End Property

        <Category("inputProperties")> _
        Public Overridable Property ToolTipText() As String
            Get
                Return _toolTipText
            End Get
            Set(value As String)
                SetToolTipText(value)
            End Set
        End Property

    End Class
End Namespace
