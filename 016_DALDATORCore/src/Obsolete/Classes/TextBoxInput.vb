' A numeric entry control pairs an inner number text box with an Ok button and an off-screen focus
' button, and keeps an accepted value apart from what is typed. Typing raises change events and
' reruns SetState, which shows or enables Ok according to AcceptMode and to whether the typed and
' accepted values differ. Clicking Ok raises _EOkClick with event args that let handlers replace
' the new value, cancel back to the accepted value, or take over entirely; on accept the value is
' stored and focus moves away. The event-args classes read range, unit and value back from the
' control they were built for, and a separate wrapper exposes the inner number box's settings to
' the property grid.
Imports DALDATOR.Core.Extensions.ComponentModel
Imports DALDATOR.Core.Obsolete
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Helper
Imports DALDATOR.Core.Classes

Namespace Obsolete.Classes
    <System.ComponentModel.DefaultEvent("_EOkClick")> _
    <System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter)), ToolboxBitmap(GetType(UserControl)), System.Diagnostics.DebuggerDisplay("{ToString}")> _
    Partial Public Class TextBoxInput_Old
        Inherits System.Windows.Forms.UserControl

        Public Sub New()

            ' This call is required by the Windows Form Designer.
            InitializeComponent()
            Padding = New Padding(0)
            Unit = String.Empty
            ' Programmable is the one mode for which SetState changes nothing, so the Ok button
            ' starts in whatever state the designer gave it.
            AcceptMode = TextBoxInputButtonMode.Programmable
            ' Placed far outside the visible area, the focus button can still receive focus after
            ' an accept without being seen.
            ButtonFocus.Location = New Point(-1000, -1000)
        End Sub

        Public Sub PerformOkClick()
            ' Goes through the button, so the same Button1_Click path runs as for a user click,
            ' with its events and reset logic. PerformClick does nothing while the button cannot
            ' be selected, so a hidden or disabled Ok, as SetState may leave it, makes this a
            ' no-op.
            ButtonOk.PerformClick()
        End Sub

        Public Sub SetState()
            ' AcceptRequired is true when the typed value differs from the accepted one.
            ' EnableByDifferentInput keeps Ok visible but disabled until then,
            ' ShowByDifferentInput keeps it enabled but hidden until then, and ShowAlways ignores
            ' it. For example, with value 5 and 5 typed, Ok is disabled in the first mode and
            ' hidden in the second.
            Select Case AcceptMode
                Case TextBoxInputButtonMode.EnableByDifferentInput
                    ButtonOk.Visible = True
                    ButtonOk.Enabled = AcceptRequired
                Case TextBoxInputButtonMode.ShowByDifferentInput
                    ButtonOk.Enabled = True
                    ButtonOk.Visible = AcceptRequired
                Case TextBoxInputButtonMode.ShowAlways
                    ButtonOk.Visible = True
                    ButtonOk.Enabled = True
                Case TextBoxInputButtonMode.Programmable
            End Select
        End Sub
        Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles ButtonOk.Click
            ' The typed number becomes the proposed value; handlers may replace it through
            ' NewValue before it is stored.
            Dim Val As Double = TextBoxNum1.value
            Dim TheEvent As New EventArgs.TextBoxInputChangedEventArgs(Val, Me)
            OnOkClick(TheEvent)
            ' Handled ends the method here and skips reset, accept and text marking, so the
            ' handler owns the whole outcome.
            If TheEvent.Handled Then Exit Sub
            ' Cancel puts the accepted value back into the text box and leaves value and its event
            ' untouched.
            If TheEvent.Cancel Then
                'reset
                TextBoxNum1.Setvalue(value)
            Else
                'accept
                If Not String.IsNullOrEmpty(TextBoxNum1.DblFormat) Then DirectCast(TextBoxNum1, System.Windows.Forms.TextBox).Text = (TheEvent.NewValue.ToString(TextBoxNum1.DblFormat))
                ' Assigning value raises _EvalueChanged and reruns SetState only if NewValue
                ' differs from the stored value.
                value = (TheEvent.NewValue)
                ' Focus moves to the off-screen button rather than staying on Ok or the text box.
                ButtonFocus.Focus()
            End If

            If TheEvent.MarkText Then TextBoxNum1.MarkText()
        End Sub


        Private Sub TextBoxNum11_Enter(sender As System.Object, e As System.EventArgs) Handles TextBoxNum1.Enter
            OnTextBoxEnter(e)
        End Sub
        Private Sub TextBoxNum1_TextChanged(sender As Object, e As System.EventArgs) Handles TextBoxNum1.TextChanged
            OnTextBoxChanged(e)
            ' Every text change rechecks the Ok button, because AcceptRequired compares the typed
            ' value against the stored one.
            SetState()
        End Sub
        Private Sub TextBoxNum1_Leave(sender As Object, e As System.EventArgs) Handles TextBoxNum1.Leave
            OnTextBoxLeave(e)
        End Sub

#Region "Events"
        Public Event _EOkClick(sender As Object, e As EventArgs.TextBoxInputChangedEventArgs)
        Protected Overridable Sub OnOkClick(e As EventArgs.TextBoxInputChangedEventArgs)
            RaiseEvent _EOkClick(Me, e)
        End Sub
        Public Event _ETextBoxEnter(sender As Object, e As System.EventArgs)
        Protected Overridable Sub OnTextBoxEnter(e As System.EventArgs)
            RaiseEvent _ETextBoxEnter(Me, e)
        End Sub
        Public Event _ETextBoxChanged(sender As Object, e As System.EventArgs)
        Protected Overridable Sub OnTextBoxChanged(e As System.EventArgs)
            RaiseEvent _ETextBoxChanged(Me, e)
        End Sub
        Public Event _ETextBoxLeave(sender As Object, e As System.EventArgs)
        Protected Overridable Sub OnTextBoxLeave(e As System.EventArgs)
            RaiseEvent _ETextBoxLeave(Me, e)
        End Sub
        Public Event _EvalueChanged(sender As Object, e As System.EventArgs)
        Protected Overridable Sub OnValueChanged(e As System.EventArgs)
            RaiseEvent _EvalueChanged(Me, e)
        End Sub
#End Region

        Public Property value As Double
            Get
                Return _value
            End Get
            Set(vValue As Double)
                ' Equal values exit before anything is written, so setting the same number raises
                ' no change event.
                If _value = vValue Then Exit Property
                _value = vValue
                ' The text box is written before the event is raised, and SetState runs last, so
                ' the Ok button reflects both.
                TextBoxNum1.Setvalue(vValue)
                OnValueChanged(System.EventArgs.Empty)
                SetState()
            End Set
        End Property
        Private _value As Double
        Public Property Unit As String
            Get
                Return _vUnit
            End Get
            Set(vValue As String)
                If _vUnit = vValue Then Exit Property
                _vUnit = vValue
                SetState()
            End Set
        End Property
        Private _vUnit As String
        Public Property InputType As TextBoxInputType
            Get
                ' The input type is kept only in the inner text box; this property stores nothing
                ' itself.
                Return TextBoxNum1.InputType
            End Get
            Set(vValue As TextBoxInputType)
                TextBoxNum1.SetInputType(vValue)
            End Set
        End Property
        Public Property Range As RangeF
            Get
                Return TextBoxNum1.Range
            End Get
            Set(ByVal vValue As RangeF)
                ' Compared against the inner box's range, since that is where the range is kept.
                If Me.Range = vValue Then Exit Property
                TextBoxNum1.SetRange(vValue)
                SetState()
            End Set
        End Property
        Public Property AcceptMode As TextBoxInputButtonMode
            Get
                Return _vAcceptMode
            End Get
            Set(vValue As TextBoxInputButtonMode)
                ' There is no equality check here, so assigning the same mode still reruns
                ' SetState.
                _vAcceptMode = vValue
                SetState()
            End Set
        End Property
        Private _vAcceptMode As TextBoxInputButtonMode
        Public ReadOnly Property AcceptRequired As Boolean
            Get
                ' This is an exact double comparison: any difference in the typed number, even in
                ' the last digit, requires an accept.
                Return Not value = TextBoxNum1.value
            End Get
        End Property
        Public ReadOnly Property valueValid As Boolean
            Get
                ' Range and value are both multiplied by the same factor before the containment
                ' test, so with factor 1000 a value of 0.5 is tested as 500 against the scaled
                ' range.
                Dim f As Integer = TextBoxNum1.InputFormatFactor
                Return (Range * f).Contains(value * f)
            End Get
        End Property
        Public Overrides Function ToString() As String
            ' For example, value 2 in a range from 0 to 10, with the same number typed, gives
            ' value=2; Min=0; Max=10; AcceptRequired=False.
            Return String.Format("value={0}; Min={1}; Max={2}; AcceptRequired={3}", value, Range.Min, Range.Max, AcceptRequired)
        End Function

    End Class

End Namespace

Namespace Obsolete.EventArgs
    ''' <summary>
    ''' Carries the proposed value from Button1_Click to _EOkClick handlers. The inherited Cancel,
    ''' together with Handled and MarkText, tells the control what to do next.
    ''' </summary>
    Public Class TextBoxInputChangedEventArgs
        Inherits System.ComponentModel.CancelEventArgs
        Public Sub New(vNewValue As Double, vTextBoxInput As Obsolete.Classes.TextBoxInput_Old)
            _vNewValue = vNewValue
            _vTextBoxInput = vTextBoxInput
        End Sub

        Public Property MarkText As Boolean
            Get
                Return _vMarkText
            End Get
            Set(vValue As Boolean)
                _vMarkText = vValue
            End Set
        End Property
        Private _vMarkText As Boolean
        Public Property NewValue As Double
            Get
                Return _vNewValue
            End Get
            Set(vValue As Double)
                ' Handlers may overwrite the value here; when the event is not cancelled, the
                ' control formats and stores whatever this holds.
                _vNewValue = vValue
            End Set
        End Property
        Private _vNewValue As Double
        Public Property Handled As Boolean
            Get
                Return _handled
            End Get
            Set(value As Boolean)
                _handled = value
            End Set
        End Property
        Private _handled As Boolean

        Public ReadOnly Property NewValueOutOfRange As Boolean
            Get
                ' Without a control the answer is False. Dbl inputs scale range and value by the
                ' inner box's format factor before testing, while other types test the raw value.
                Return If(_vTextBoxInput Is Nothing, False, _
                If(Me._vTextBoxInput.InputType = DALDATOR.Core.Enums.TextBoxInputType.Dbl, _
                   Not (_vTextBoxInput.Range * _vTextBoxInput.TextBoxNum1.InputFormatFactor).Contains(_vNewValue * _vTextBoxInput.TextBoxNum1.InputFormatFactor), _
                   Not _vTextBoxInput.Range.Contains(_vNewValue)))
            End Get
        End Property

        Public ReadOnly Property CurValue As Double
            Get
                ' This is the control's accepted value, as opposed to NewValue, and 0 when no
                ' control was given.
                Return If(_vTextBoxInput Is Nothing, 0, Me._vTextBoxInput.value)
            End Get
        End Property
        Public ReadOnly Property Range As DALDATOR.Core.Structures.RangeF
            Get
                Return If(_vTextBoxInput Is Nothing, Nothing, Me._vTextBoxInput.Range)
            End Get
        End Property
        Public ReadOnly Property Unit As String
            Get
                Return If(_vTextBoxInput Is Nothing, Nothing, Me._vTextBoxInput.Unit)
            End Get
        End Property
        Public ReadOnly Property AcceptRequired As Boolean
            Get
                Return If(_vTextBoxInput Is Nothing, False, Me._vTextBoxInput.AcceptRequired)
            End Get
        End Property
        Private _vTextBoxInput As Obsolete.Classes.TextBoxInput_Old  'old
    End Class
End Namespace

Namespace EventArgs


    <DebuggerDisplay("{ToString}")>
    Partial Public Class TextBoxInputAcceptingEventArgs
        Inherits System.ComponentModel.CancelEventArgs
        Public Sub New(vNewValue As Double, vTextBoxInput As TextBoxInput)
            SetNewValue(vNewValue)
            _TextBoxInput = vTextBoxInput
        End Sub
        ''' <summary>
        ''' This is a helper function for the user.
        ''' </summary>
        Public Sub ThrowArgumentOutOfRangeException()
            ' Reports the control's stored value, not NewValue, with the framework's default
            ' out-of-range message taken from a new parameterless exception.
            Throw New System.ArgumentOutOfRangeException("value", _TextBoxInput.value, New System.ArgumentOutOfRangeException().Message)
        End Sub
        Public Sub ThrowArgumentOutOfRangeException(vParameterName As String, vMessage As String)
            Throw New System.ArgumentOutOfRangeException(vParameterName, vMessage)
        End Sub

        Public ReadOnly Property NewValue As Double
            Get
                Return _NewValue
            End Get
        End Property
        Public Sub SetNewValue(value As Double)
            _NewValue = value
        End Sub
        Private _NewValue As Double

        Public ReadOnly Property NewValueOutOfRange As Boolean
            Get
                With _TextBoxInput
                    ' For Dbl inputs, range and value are scaled by a fixed 1000 before testing,
                    ' whatever the inner box's format factor is; other input types test the raw
                    ' value.
                    Return If(.InputType = DALDATOR.Core.Enums.TextBoxInputType.Dbl, _
                   Not (.Range * 1000).Contains(_NewValue * 1000), _
                   Not .Range.Contains(_NewValue))
                End With
            End Get
        End Property

        Public ReadOnly Property Range As RangeF
            Get
                Return _TextBoxInput.Range
            End Get
        End Property
        Public ReadOnly Property TextBoxInput As TextBoxInput
            Get
                Return _TextBoxInput
            End Get
        End Property
        ''' <summary>
        ''' If true then the value has been changed and still require accepting
        ''' </summary>
        Public ReadOnly Property AcceptRequired As Boolean
            Get
                ' True when the proposed value differs from the control's stored value, compared
                ' exactly.
                Return Not _NewValue = _TextBoxInput.value
            End Get
        End Property
        ''' <summary>
        ''' Fixed at construction; Range, AcceptRequired and NewValueOutOfRange read it live on each
        ''' access.
        ''' </summary>
        Private ReadOnly _TextBoxInput As TextBoxInput

    End Class

    <DebuggerDisplay("{ToString}")>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Public Class TextBoxInputChangedEventArgs
        Inherits System.EventArgs
        Friend _TextBoxInput As TextBoxInput
        Public Sub New(textBoxInput As TextBoxInput)
            _TextBoxInput = textBoxInput
        End Sub
        Public ReadOnly Property value As Double
            Get
                ' Read live from the control on each access, so a handler that keeps these args
                ' sees later changes too.
                Return _TextBoxInput.value
            End Get
        End Property
        Public ReadOnly Property ValueOutOfRange As Boolean
            Get
                Return _TextBoxInput.ValueOutOfRange
            End Get
        End Property
    End Class

End Namespace

Namespace Classes
    ''' <summary>
    ''' Wraps a TextBoxNum so its settings show as one expandable node in a property grid, grouped
    ''' under the ReadWrite and ReadOnly categories; nothing is stored here.
    ''' </summary>
    <DebuggerDisplay("{ToString}")> _
    <System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Class TextBoxNumProperties
        Friend _TextBoxNum As TextBoxNum
        Public Sub New(vTextBoxNum As TextBoxNum)
            _TextBoxNum = vTextBoxNum
        End Sub

        <System.ComponentModel.Category("ReadWrite")> _
        Public Property BackColorBad As Color
            Get
                Return _TextBoxNum.BackColorBad
            End Get
            Set(ByVal value As Color)
                ' Writes go through the box's setter methods rather than its properties; MaxLength
                ' below is the one property assigned directly.
                _TextBoxNum.SetBackColorBad(value)
            End Set
        End Property

        <System.ComponentModel.Category("ReadWrite")> _
        Public Property BackColorGood As Color
            Get
                Return _TextBoxNum.BackColorGood
            End Get
            Set(ByVal value As Color)
                _TextBoxNum.SetBackColorGood(value)
            End Set
        End Property

        <System.ComponentModel.Category("ReadWrite")> _
        Public Property MaxLength As Integer
            Get
                Return _TextBoxNum.MaxLength
            End Get
            Set(ByVal value As Integer)
                _TextBoxNum.MaxLength = (value)
            End Set
        End Property

        <System.ComponentModel.Category("ReadWrite")> _
        Public Property DblFormat As String
            Get
                Return _TextBoxNum.DblFormat
            End Get
            Set(ByVal value As String)
                _TextBoxNum.SetDblFormat(value)
            End Set
        End Property

        <System.ComponentModel.Category("ReadOnly")> _
        Public ReadOnly Property InputFormat As String
            Get
                Return _TextBoxNum.InputFormat
            End Get
        End Property

        <System.ComponentModel.Category("ReadOnly")> _
        Public ReadOnly Property InputFormatFactor As Integer
            Get
                Return _TextBoxNum.InputFormatFactor
            End Get
        End Property

        <System.ComponentModel.Category("ReadWrite")> _
        Public Property InputType As Enums.TextBoxInputType
            Get
                Return _TextBoxNum.InputType
            End Get
            Set(ByVal value As Enums.TextBoxInputType)
                _TextBoxNum.SetInputType(value)
            End Set
        End Property


        <System.ComponentModel.Category("ReadWrite")> _
        Public Property IntFormat As String
            Get
                Return _TextBoxNum.IntFormat
            End Get
            Set(ByVal value As String)
                _TextBoxNum.SetIntFormat(value)
            End Set
        End Property

        <System.ComponentModel.Category("ReadOnly")> _
        Public ReadOnly Property LigalCharsArray As Char()
            Get
                Return _TextBoxNum.LigalCharsArray
            End Get
        End Property

        <System.ComponentModel.Category("ReadWrite")> _
        Public Property Range As Structures.RangeF
            Get
                Return _TextBoxNum.Range
            End Get
            Set(ByVal value As Structures.RangeF)
                _TextBoxNum.SetRange(value)
            End Set
        End Property

        <System.ComponentModel.Category("ReadWrite")> _
        Public Property ShowToolTip As Boolean
            Get
                Return _TextBoxNum.ShowToolTip
            End Get
            Set(ByVal value As Boolean)
                _TextBoxNum.SetShowToolTip(value)
            End Set
        End Property

        <System.ComponentModel.Category("ReadOnly")> _
        Public ReadOnly Property Text As String
            Get
                ' Listed as read-only, so the grid shows the text without letting it be edited.
                Return _TextBoxNum.Text
            End Get
        End Property

        <System.ComponentModel.Category("ReadWrite")> _
        Public Property ToolTipText As String
            Get
                Return _TextBoxNum.ToolTipText
            End Get
            Set(ByVal value As String)
                _TextBoxNum.SetToolTipText(value)
            End Set
        End Property

        <System.ComponentModel.Category("ReadWrite")> _
        Public Property value As Double
            Get
                Return _TextBoxNum.value
            End Get
            Set(ByVal value As Double)
                ' Sets the box through Setvalue, the same call TextBoxInput_Old uses to show its
                ' accepted value.
                _TextBoxNum.Setvalue(value)
            End Set
        End Property

    End Class
End Namespace
