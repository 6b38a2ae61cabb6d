Imports System.ComponentModel

Namespace Obsolete.Classes
''' <summary>
''' Control to Enter Doubles. Gives you a textbox and an ok button. If the number changes the OK Button gets enabled and when you press it,
''' an event get raised so you can check/correct or set the Value to the controls Value.
''' </summary>
''' <remarks>No validation of the number is done in this control! If you need validation write a handler catch the event _EOkClick, validate the number and set it.</remarks>
<DefaultEvent("_EOkClick"), _
Diagnostics.DebuggerDisplay("{ToString}"), ToolboxBitmap(GetType(UserControl)), _
TypeConverter(GetType(ExpandableObjectConverter))> _
Public Class TextBoxInput_Old
    Public Sub New()
        InitializeComponent()
        MyBase.Padding = New Padding(0)
        Unit = String.Empty
        ' Programmable leaves the OK button's visibility and enabling entirely to the host.
        AcceptMode = Enums.TextBoxInputButtonMode.Programmable
        ' ButtonFocus sits off-screen but stays focusable, so an accepted value can take focus
        ' away from the textbox and fire its Leave.
        ButtonFocus.Location = New Point(-1000, -1000)
    End Sub

#Region "Methods"
    ''' <summary>
    ''' Raises the Okay-Click by performing a click on the OK button.
    ''' </summary>
    Public Sub PerformOkClick()
        ' PerformClick raises Click only while the button is visible and enabled, so in the hiding
        ' or disabling modes this does nothing when no accept is pending.
        ButtonOk.PerformClick()
    End Sub

    Public Sub SetState()
        Select Case AcceptMode
            Case Enums.TextBoxInputButtonMode.EnableByDifferentInput
                ButtonOk.Visible = True
                ButtonOk.Enabled = AcceptRequired
            Case Enums.TextBoxInputButtonMode.ShowByDifferentInput
                ButtonOk.Enabled = True
                ButtonOk.Visible = AcceptRequired
            Case Enums.TextBoxInputButtonMode.ShowAlways
                ButtonOk.Visible = True
                ButtonOk.Enabled = True
            Case Enums.TextBoxInputButtonMode.Programmable
                ' do nothing
        End Select
    End Sub
#End Region

    #Region "Events"
    Private Sub Button1_Click(sender As Object, e As System.EventArgs) Handles ButtonOk.Click
        Dim val As Double = TextBoxNum1.value
        Dim ea As New DALDATOR.Framework.Core.Obsolete.EventArgs.TextBoxInputChangedEventArgs(val, Me)
        OnOkClick(ea)

        ' A handler that sets Handled takes over completely; no restore, accept or text marking
        ' happens here.
        If ea.Handled Then Return

        If ea.Cancel Then
            ' Cancel puts the last accepted value back into the textbox.
            TextBoxNum1.Setvalue(value)
        Else
            ' Without a DblFormat the text is only rewritten if the value setter sees a change.
            If Not String.IsNullOrEmpty(TextBoxNum1.DblFormat) Then TextBoxNum1.Text = ea.NewValue.ToString(TextBoxNum1.DblFormat)
            value = ea.NewValue
            ' Focus moves to the hidden button so the textbox loses focus after accepting.
            ButtonFocus.Focus()
        End If

        If ea.MarkText Then TextBoxNum1.MarkText()
    End Sub

    Private Sub TextBoxNum11_Enter(sender As Object, e As System.EventArgs) Handles TextBoxNum1.Enter
        OnTextBoxEnter(e)
    End Sub

    Private Sub TextBoxNum1_TextChanged(sender As Object, e As System.EventArgs) Handles TextBoxNum1.TextChanged
        OnTextBoxChanged(e)
        ' Keeps the OK button in step with AcceptRequired after every edit.
        SetState()
    End Sub

    Private Sub TextBoxNum1_Leave(sender As Object, e As System.EventArgs) Handles TextBoxNum1.Leave
        OnTextBoxLeave(e)
    End Sub
    #End Region

#Region "custom events definition"
    Public Event _EOkClick(sender As Object, e As DALDATOR.Framework.Core.Obsolete.EventArgs.TextBoxInputChangedEventArgs)

    Public Event _ETextBoxEnter(sender As Object, e As System.EventArgs)

    Public Event _ETextBoxChanged(sender As Object, e As System.EventArgs)

    Public Event _ETextBoxLeave(sender As Object, e As System.EventArgs)

    Public Event _EvalueChanged(sender As Object, e As System.EventArgs)
#End Region

#Region "Events Protected Methods"
    ''' <summary>
    ''' Overrides must call the base method or _EOkClick is never raised.
    ''' </summary>
    Protected Overridable Sub OnOkClick(e As DALDATOR.Framework.Core.Obsolete.EventArgs.TextBoxInputChangedEventArgs)
        RaiseEvent _EOkClick(Me, e)
    End Sub

    Protected Overridable Sub OnTextBoxEnter(e As System.EventArgs)
        RaiseEvent _ETextBoxEnter(Me, e)
    End Sub

    Protected Overridable Sub OnTextBoxChanged(e As System.EventArgs)
        RaiseEvent _ETextBoxChanged(Me, e)
    End Sub

    Protected Overridable Sub OnTextBoxLeave(e As System.EventArgs)
        RaiseEvent _ETextBoxLeave(Me, e)
    End Sub

    Protected Overridable Sub OnValueChanged(e As System.EventArgs)
        RaiseEvent _EvalueChanged(Me, e)
    End Sub
#End Region

#Region "Properties"
    Private _value As Double

    ''' <summary>Gets or sets the value of the inputbox.</summary>
    Public Property value() As Double
        Get
            Return _value
        End Get
        Set(ByVal Value As Double)
            ' Exact equality: no event and no SetState when the same value is set again.
            If _value = Value Then Return
            _value = Value
            TextBoxNum1.Setvalue(Value)
            OnValueChanged(System.EventArgs.Empty)
            SetState()
        End Set
    End Property

    Private _vUnit As String
    ''' <summary>Gets or sets the unit of the value.</summary>
    Public Property Unit() As String
        Get
            Return _vUnit
        End Get
        Set(ByVal Value As String)
            If _vUnit = Value Then Return
            _vUnit = Value
            SetState()
        End Set
    End Property
    ''' <summary>Gets or sets the input type of the textbox.</summary>
    Public Property InputType() As Enums.TextBoxInputType
        Get
            Return TextBoxNum1.InputType
        End Get
        Set(ByVal value As Enums.TextBoxInputType)
            TextBoxNum1.SetInputType(value)
        End Set
    End Property
    ''' <summary>Gets or sets the inputs range as an RangeF</summary>
    Public Property Range() As Structures.RangeF
        Get
            Return TextBoxNum1.Range
        End Get
        Set(ByVal value As Structures.RangeF)
            ' An unchanged range skips SetState.
            If Range = value Then Exit Property
            TextBoxNum1.SetRange(value)
            SetState()
        End Set
    End Property

    Private _vAcceptMode As Enums.TextBoxInputButtonMode
    ''' <summary>
    ''' Determine the aktions of the Button and its state.
    ''' </summary>
    Public Property AcceptMode() As Enums.TextBoxInputButtonMode
        Get
            Return _vAcceptMode
        End Get
        Set(ByVal Value As Enums.TextBoxInputButtonMode)
            ' No equality check, so setting the same mode still reapplies SetState.
            _vAcceptMode = Value
            SetState()
        End Set
    End Property

    ''' <summary> Returns a Value of the inputs state.</summary>
    Public ReadOnly Property AcceptRequired() As Boolean
        Get
            ' Exact Double comparison: 1.0 typed against an accepted 1.0000001 still requires
            ' accepting.
            Return Not (value = TextBoxNum1.value)
        End Get
    End Property

    Public ReadOnly Property valueValid() As Boolean
        Get
            Dim mul As Integer = TextBoxNum1.InputFormatFactor
            ' Range and value are scaled by the same factor; with factor 100, value 0.5 is checked
            ' as 50.
            Return (Range * CDbl(mul)).Contains(value * mul)
        End Get
    End Property
#End Region

    Public Overrides Function ToString() As String
        ' Also serves as the debugger display text.
        Return String.Format("value={0}; Min={1}; Max={2}; AcceptRequired={3}", value, Range.Min, Range.Max, AcceptRequired)
    End Function
End Class
End Namespace
