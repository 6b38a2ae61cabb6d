' Implements a numeric input box that keeps two values apart: the shown, typed value
' (BackgroundValue, held in the base class's value) and the committed value in _value. Typing
' changes only the shown value. Accept, through Enter or an accept button, runs Setvalue, which
' raises _EAccepting so handlers can cancel or alter the value, then commits it and raises
' _EvalueChanged. Cancel, through Escape, puts the committed value back on screen. A bold font and
' AcceptRequired mark a pending difference; TextBoxInputCollection spreads accept, cancel and
' events over member boxes, and TextBoxInputButton derives a linked button's Enabled and Visible
' from that pending state.
Imports DALDATOR.Core._Basics

Namespace Classes
  ''' <summary>
  ''' Class for User Input 
  ''' </summary>
  <System.Drawing.ToolboxBitmap("C:\DALDATOR\FrameWork\Core\Control\Resources\InputField16x16.png")> _
  <System.ComponentModel.DefaultEvent("_EAccepting")> _
  Public Class TextBoxInput
    Inherits TextBoxNum

#Region " FIELDS "

    'Default
    Friend _value As Double
    ''' <summary>
    ''' While True, value returns BackgroundValue instead of _value; it is set only around base
    ''' calls in SetState_BackColor and SetState_TextFormat_xxxxxxx, so the base judges the shown
    ''' input rather than the committed one.
    ''' </summary>
    Friend _BasevalueRequired As Boolean
    ''' <summary>
    ''' Set by OnLeave while text is present, so SetState_TextFormat_xxxxxxx does nothing during the
    ''' base leave handling.
    ''' </summary>
    Friend _IgnoreFormatting As Boolean
    ''' <summary>
    ''' One-shot flag: when True, the next Setvalue skips its no-change shortcut and commits anyway;
    ''' Setvalue clears it first on every call.
    ''' </summary>
    Friend _TotalRangeChanged As Boolean
    ''' <summary>
    ''' Linked both ways through SetAcceptButton, so the button can reach this box and its
    ''' AcceptRequired state.
    ''' </summary>
    Friend _AcceptButton As TextBoxInputAcceptButton
    Friend _CancelButton As TextBoxInputCancelButton
    ''' <summary>
    ''' Receives focus after each Accept and Cancel through SetState_Focus; when it is a
    ''' TextBoxInputFocusButton, it is also linked back to this box.
    ''' </summary>
    Friend WithEvents _FocusControl As Control

#End Region

#Region " EVENTS "

    ''' <summary>
    ''' Raised by Setvalue after the shown value is set but before the commit; a handler can set
    ''' Cancel to reject the value or change NewValue to commit a different one.
    ''' </summary>
    Public Event _EAccepting(ByVal sender As Object, ByVal e As EventArgs.TextBoxInputAcceptingEventArgs)
    ''' <summary>
    ''' Raised only after a successful commit, once _value and the shown value agree again.
    ''' </summary>
    Public Event _EvalueChanged(ByVal sender As Object, ByVal e As EventArgs.TextBoxInputChangedEventArgs)

#Region " PRIVATE "

#Region " METHODEN "

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overridable Overloads Sub OnAccepting(ByVal e As EventArgs.TextBoxInputAcceptingEventArgs)
      ' Overridable hook; TextBoxInputCollection calls it to re-raise member events as its own,
      ' passing the same args object on.
      RaiseEvent _EAccepting(Me, e)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overridable Overloads Sub OnValueChanged(ByVal e As EventArgs.TextBoxInputChangedEventArgs)
      RaiseEvent _EvalueChanged(Me, e)
    End Sub

#End Region

#End Region

#End Region

#Region " INITIALIZE "

#Region " NEW "

    ''' <summary>
    ''' Standart Constructor
    ''' </summary>
    Public Sub New()
      MyBase.New()
    End Sub

#End Region

#End Region

#Region " OVERRIDES "

    ''' <summary>
    ''' The base runs first, and its KeyDown handlers can set Handled to stop the default here.
    ''' KeyData includes modifiers, so only plain Return accepts and plain Escape reverts. Failures
    ''' go to HandleException instead of leaving the key handler.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
      MyBase.OnKeyDown(e)
      If e.Handled Then Exit Sub
      Try
        Select Case e.KeyData
          Case Keys.Return
            Me.Accept()
          Case Keys.Escape
            Me.Cancel()
        End Select
      Catch ex As Exception
        Me.HandleException(Me, ex)
      End Try
    End Sub

    Protected Overrides Sub OnTextChanged(ByVal e As System.EventArgs)
      MyBase.OnTextChanged(e)
      ' Each text change re-evaluates AcceptRequired, so the bold font follows the typed state.
      Me.SetState_TextFont()
    End Sub

    Protected Overrides Sub OnLeave(ByVal e As System.EventArgs)
      ' The flag is set only when there is text, so an empty box still gets the base's leave-time
      ' formatting. It is reset afterwards so later formatting runs normally.
      Me._IgnoreFormatting = Not String.IsNullOrEmpty(Text)
      MyBase.OnLeave(e)
      Me._IgnoreFormatting = False
    End Sub

    ''' <summary>
    ''' Focus returns to the box, and the shown value is reset to value, which is the committed
    ''' value outside base calls. The exception then goes to the shared handler. The result is
    ''' always True, so callers treat the error as handled.
    ''' </summary>
    Public Overrides Function HandleException(ByVal sender As Object, ByVal ex As Exception) As Boolean
      Me.Focus()
      Me.SetBackgroundValue(value)
      Call Basics.HandleException(Me, ex)
      Return True
    End Function

#End Region

#Region " PUBLIC "


#Region " SHARED "


#End Region

#Region " NON-SHARED "

#Region " _ENABLE_ "

#Region " INSTANCE "

#Region " METHODEN "

    ''' <summary>
    ''' Das was als Laufzahl angezeigt wird wird auch als valide übernommen 
    ''' </summary>
    ''' <returns>Zurückgegeben wird true wenn index geändert wurde. wenn es auch noch den neuen Index gab wird true returned. falls der index schon gesetzt war wird false zurückgegeben</returns>
    Public Overridable Function Accept() As Boolean
      ' Commits whatever is shown; the result is Setvalue's: False when nothing changed or a
      ' handler cancelled. Focus moves on in either case.
      Dim ReturnValue As Boolean = Me.Setvalue(Me.BackgroundValue)
      Me.SetState_Focus()
      Return ReturnValue
    End Function

    ''' <summary>
    ''' Der zu letzt gültige Wert ist wieder der neue Angezeigte Wert
    ''' </summary>
    Public Overridable Sub Cancel()
      ' Discards typed input by showing the committed value again, then moves focus and clears the
      ' bold state.
      Me.SetBackgroundValue(Me.value)
      Me.SetState_Focus()
      Me.SetState_TextFont()
    End Sub

    ''' <summary>
    ''' Setzt den Hintergund wert ohne Event und Validierung
    ''' </summary>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Friend Overloads Sub SetBackgroundValue(ByVal value As Double)
      ' Calls the base Setvalue directly and bypasses this class's override, so only the shown
      ' value changes, with no _EAccepting, no commit and no range check here.
      MyBase.Setvalue(value)
    End Sub

    ''' <summary>
    ''' Sets the Index of the Value (value as double)
    ''' </summary>
    ''' <param name="value">double value as new value</param>
    ''' <returns>true wenn Index gesetzt wurde, falls derselbe index bereits gesetzt war wird false zurückgegeben</returns>
    ''' <remarks>Dieser Code kann bei Fehler auch Missbraucht werden um einen TextBoxInput.Validate_Text_incl_UnderLogicOperations zu simulieren</remarks>
    Public Overrides Function Setvalue(ByVal value As Double) As Boolean
      ' Example: committed 5, shown 7, Setvalue(7). The shortcut fails because _value is 5, so 7
      ' is shown and offered through _EAccepting. Unless a handler cancels, NewValue is committed,
      ' the shown value is synced to it, AcceptRequired turns False and _EvalueChanged fires.
      Dim _ForceSetValue As Boolean = Me._TotalRangeChanged
      Me._TotalRangeChanged = False
      ' Nothing to do only when both the committed and the shown value already equal value and no
      ' forced commit is pending. The result is then False, with the font refreshed.
      If Not _ForceSetValue AndAlso Me._value = value AndAlso Me.BackgroundValue = value Then Me.SetState_TextFont() : Return False
      ' The proposed value is shown before the event, so handlers and the screen see what is being
      ' accepted.
      Me.SetBackgroundValue(value)
      Dim ei As New EventArgs.TextBoxInputAcceptingEventArgs(value, Me)
      Try
        Me.OnAccepting(ei)
        ' A cancel restores the committed value on screen and returns False, leaving _value
        ' unchanged and raising no _EvalueChanged.
        If ei.Cancel Then Me.Cancel() : Return False
      Catch ex As Exception
        ' On a handler exception, the shown value is reverted only if Cancel was already set; the
        ' exception then passes on. Finally refreshes the font on every path.
        If ei.Cancel Then Me.Cancel()
        Throw ex
      Finally
        Me.SetState_TextFont()
      End Try
      ' NewValue is formatted with InputFormat and converted back to Double, so the committed
      ' value is rounded to the shown precision. With a format such as "0.00", 1.234 becomes
      ' "1.23" and then 1.23.
      Me._value = ei.NewValue.ToString(Me.InputFormat)
      ' Syncing the shown value to the rounded commit makes AcceptRequired False. The font update
      ' below depends on this order.
      Me.SetBackgroundValue(Me._value)
      Me.SetState_TextFont() 'must Follow SetBackgroundValue(MyBase.value)
      Me.OnValueChanged(New EventArgs.TextBoxInputChangedEventArgs(Me))
      Return True
    End Function

    Public Overrides Sub SetRange(ByVal value As Structures.Range)
      ' Returns early when the base range already equals the rounded form value.RoundF, which
      ' avoids base range handling when nothing changes.
      If MyBase.Range = value.RoundF Then Exit Sub
      MyBase.SetRange(value)
    End Sub

    ''' <summary>
    ''' Sets the BackColor to good/bad and AcceptRequired
    ''' </summary>
    ''' <remarks>Sets if BasValue required unequal the shown value</remarks>
    Protected Overrides Sub SetState_BackColor()
      ' While the base sets the good or bad colour, value reports the shown input, so the colour
      ' judges what was typed rather than what was committed.
      Me._BasevalueRequired = True
      MyBase.SetState_BackColor()
      Me._BasevalueRequired = False
    End Sub

    Protected Overrides Sub SetState_TextFormat_xxxxxxx()
      If Me._IgnoreFormatting Then Exit Sub 'Reentrancy
      ' Re-rounds the committed value to the current format before the base reformats the display
      ' from the shown value.
      Me._value = Me._value.ToString(Me.InputFormat)
      Me._BasevalueRequired = True
      MyBase.SetState_TextFormat_xxxxxxx()
      Me._BasevalueRequired = False
    End Sub

    Protected Overridable Sub SetState_TextFont()
      ' Bold means the shown value differs from the committed one. A new Font is created only when
      ' the style actually changes.
      Dim Style As FontStyle = If(Me.AcceptRequired, FontStyle.Bold, FontStyle.Regular)
      If Style = Me.Font.Style Then Exit Sub
      Me.Font = New Font(Me.Font, Style)
    End Sub

    ''' <summary>
    ''' Sets the Focus to the SetFocusControl
    ''' </summary>
    Protected Friend Overridable Sub SetState_Focus()
      ' Called from another thread, it marshals itself onto the UI thread with Invoke and returns.
      ' With no focus control set, it does nothing.
      If Me.InvokeRequired Then Me.Invoke(New Threading.ThreadStart(AddressOf Me.SetState_Focus)) : Exit Sub
      If Me.FocusControl Is Nothing Then Exit Sub
      Me.FocusControl.Focus()
    End Sub

#End Region

#Region " FUNCTIONS "

#Region " SETTER "

    Public Overrides Sub SetIntFormat(ByVal value As String)
      ' Pending input is discarded before a format change, so a value that was never accepted is
      ' not reformatted and kept under the new format.
      If Me.AcceptRequired Then Me.Cancel()
      MyBase.SetIntFormat(value)
    End Sub

    Public Overrides Sub SetDblFormat(ByVal value As String)
      If Me.AcceptRequired Then Me.Cancel()
      MyBase.SetDblFormat(value)
    End Sub


    Public Sub SetAcceptButton(ByVal value As TextBoxInputAcceptButton)
      ' A previous button other than value is unlinked first, so it no longer points at this box.
      ' Passing Nothing clears the link; passing the same button relinks it harmlessly.
      If Not Me._AcceptButton Is Nothing AndAlso Not Me._AcceptButton Is value Then Me._AcceptButton.SetTextBoxInput(Nothing)
      Me._AcceptButton = value
      If value Is Nothing Then Exit Sub
      Me._AcceptButton.SetTextBoxInput(Me)
    End Sub

    Public Sub SetCancelButton(ByVal value As TextBoxInputCancelButton)
      ' Same two-way linking rules as SetAcceptButton, applied to the cancel button.
      If Not Me._CancelButton Is Nothing AndAlso Not Me._CancelButton Is value Then Me._CancelButton.SetTextBoxInput(Nothing)
      Me._CancelButton = value
      If value Is Nothing Then Exit Sub
      Me._CancelButton.SetTextBoxInput(Me)
    End Sub

    Public Sub SetFocusControl(ByVal value As Control)
      ' Only a TextBoxInputFocusButton takes part in back-linking; any other control is just a
      ' focus target. A replaced focus button is unlinked unless it is the new value.
      If TypeOf Me._FocusControl Is TextBoxInputFocusButton AndAlso Not Me._FocusControl Is Nothing AndAlso Not Me._FocusControl Is value Then
        CType(Me._FocusControl, TextBoxInputFocusButton).SetTextBoxInput(Nothing)
      End If

      Me._FocusControl = value

      If Not value Is Nothing AndAlso TypeOf value Is TextBoxInputFocusButton Then
        CType(value, TextBoxInputFocusButton).SetTextBoxInput(Me)
      End If
    End Sub

#End Region

    Public Overridable Function HandleArgumentOutOfRangeException(ByVal sender As Object, ByVal ex As Exception) As Boolean
      ' Gives range errors the same treatment as any other exception.
      Return Me.HandleException(sender, ex)
    End Function

#End Region

#Region " PROPERTIES "

    Public ReadOnly Property BackgroundValue() As Double
      <System.Diagnostics.DebuggerNonUserCode()> _
      Get
        ' The base value is what the box shows and the user typed, which is not always committed.
        Return MyBase.value
      End Get
    End Property

    ''' <summary>
    ''' Returns an indicator if light blue should appear
    ''' </summary>
    Public Overridable ReadOnly Property AcceptRequired() As Boolean
      Get
        ' Exact Double comparison. For example, shown 7 and committed 5 give True; after a commit,
        ' both hold the same rounded number, giving False.
        Return Me.BackgroundValue <> Me._value
      End Get
    End Property

    ''' <summary>
    ''' Returns the actual value of this Textbox (Value as double)
    ''' </summary>
    Public Overrides ReadOnly Property value() As Double
      Get
        ' Normally the committed value; only inside the base calls that set _BasevalueRequired is
        ' it the shown input.
        Return If(Me._BasevalueRequired, Me.BackgroundValue, Me._value)
      End Get
    End Property

    Public Overridable ReadOnly Property ValueOutOfRange() As Boolean
      Get
        ' Checks value against Range, so outside the base calls it tests the committed value
        ' rather than the typed one.
        Return Not Me.Range.Contains(value)
      End Get
    End Property

    Public ReadOnly Property AcceptButton() As TextBoxInputAcceptButton
      <System.Diagnostics.DebuggerNonUserCode()> _
      Get
        Return Me._AcceptButton
      End Get
    End Property

    Public ReadOnly Property CancelButton() As TextBoxInputCancelButton
      <System.Diagnostics.DebuggerNonUserCode()> _
      Get
        Return Me._CancelButton
      End Get
    End Property

    Public ReadOnly Property FocusControl() As Control
      Get
        Return Me._FocusControl
      End Get
    End Property

#End Region

#Region " ---TOOL--- "

    Public Overrides Function ToString() As String
      If Me.AcceptRequired Then
        ' With a pending input, the text shows the attempted value plus a type marker: F for Dbl
        ' input, n otherwise. Example: Dbl type, shown 7.5, range 0 to 10 gives "<Try=7.5F>,
        ' Min=0, Max=10".
        Return String.Format("<Try={0}{3}>, Min={1}, Max={2}", Me.BackgroundValue, Me.Range.Min, Me.Range.Max, IIf(Me.InputType = Enums.TextBoxInputType.Dbl, "F", "n"))
      End If
      Return MyBase.ToString()
    End Function


#End Region

#End Region

#Region " SHARED "

#Region " SUB "

#Region "-- INITIALIZE --"

#End Region

#End Region

#Region " FUNCTIONS "

#End Region

#Region " PROPERTIES "

#End Region

#End Region

#End Region

#End Region

#End Region

  End Class

#Region " ---COLLECTION--- "

  ''' <summary>
  ''' Groups several TextBoxInput boxes under one read-only, disabled box. Member events are
  ''' re-raised as its own, Enter and Escape in any member accept or cancel all of them, and
  ''' single-value members are blocked by compile-time Obsolete errors, empty bodies or runtime
  ''' exceptions.
  ''' </summary>
  Public Class TextBoxInputCollection
    Inherits TextBoxInput 'Parent


#Region " FIELDS "


    ''' <summary>
    ''' Member boxes, kept in the order they were added; Accept and Cancel walk them in this order.
    ''' </summary>
    Friend _List As New List(Of TextBoxInput)

#End Region

#Region " INITIALIZE "

    Public Sub New()
      MyBase.New()
      ' Uses MyBase.ReadOnly because this class's own ReadOnly setter throws.
      MyBase.ReadOnly = True
      Me.Enabled = False
    End Sub

#End Region

#Region " OVERRIDES "

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
      ' Detaches every member handler before disposal, so members stop calling into this
      ' collection. A second Dispose returns at once.
      If Me.IsDisposed Then Exit Sub
      For Each item As TextBoxInput In Me._List
        RemoveHandler item._EAccepting, AddressOf Me._TextBoxInput__EAccepting
        RemoveHandler item._EvalueChanged, AddressOf Me._TextBoxInput__EvalueChanged
        RemoveHandler item.TextChanged, AddressOf Me._TextBoxInput_TextChanged
        RemoveHandler item.KeyDown, AddressOf Me._TextBoxInput_KeyDown
      Next
      Me._List.Clear()
      MyBase.Dispose(disposing)
    End Sub

#End Region

#Region " OVERRIDES DISABLE "

    Public Function AddTextBoxInput(ByVal item As TextBoxInput) As Integer
      ' A duplicate or Nothing returns 0; otherwise the new member count is returned. Removing
      ' handlers before adding them keeps exactly one subscription per event.
      If Me._List.Contains(item) Then Return 0

      If item Is Nothing Then Return 0
      Me._List.Add(item)
      RemoveHandler item._EAccepting, AddressOf Me._TextBoxInput__EAccepting
      RemoveHandler item._EvalueChanged, AddressOf Me._TextBoxInput__EvalueChanged
      RemoveHandler item.TextChanged, AddressOf Me._TextBoxInput_TextChanged
      RemoveHandler item.KeyDown, AddressOf Me._TextBoxInput_KeyDown
      AddHandler item._EAccepting, AddressOf Me._TextBoxInput__EAccepting
      AddHandler item._EvalueChanged, AddressOf Me._TextBoxInput__EvalueChanged
      AddHandler item.TextChanged, AddressOf Me._TextBoxInput_TextChanged
      AddHandler item.KeyDown, AddressOf Me._TextBoxInput_KeyDown
      ' Runs TextBoxInput.OnTextChanged on the collection, so its bold state is recomputed from
      ' the members through the overridden AcceptRequired.
      MyBase.OnTextChanged(System.EventArgs.Empty)
      Return Me._List.Count
    End Function

    Public Sub RemoveTextBoxInput(ByVal item As TextBoxInput)
      ' Removing a box that is not a member changes nothing in the list, but its handlers are
      ' still detached and the text-changed refresh still runs.
      Me._List.Remove(item)
      If item Is Nothing Then Exit Sub
      RemoveHandler item._EAccepting, AddressOf Me._TextBoxInput__EAccepting
      RemoveHandler item._EvalueChanged, AddressOf Me._TextBoxInput__EvalueChanged
      RemoveHandler item.TextChanged, AddressOf Me._TextBoxInput_TextChanged
      RemoveHandler item.KeyDown, AddressOf Me._TextBoxInput_KeyDown

      MyBase.OnTextChanged(System.EventArgs.Empty)
    End Sub

    Public Overrides Function Accept() As Boolean
      Dim ReturnValue As Boolean
      ' Every member is accepted, with no stop at the first success. The result is True if at
      ' least one member committed.
      For Each item As TextBoxInput In Me._List
        If item.Accept Then ReturnValue = True
      Next
      Me.SetState_Focus()
      Return ReturnValue
    End Function

    Public Overrides Sub Cancel()
      For Each item As TextBoxInput In Me._List
        item.Cancel()
      Next
      Me.SetState_Focus()
    End Sub

    ''' <summary>
    ''' Obsolete with True makes any direct call a compile error; the empty body makes calls that
    ''' reach it through base code do nothing.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.Obsolete("Accessing SetState_TextFormat_xxxxxxx is invalid", True)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Protected Overrides Sub SetState_TextFormat_xxxxxxx()
    End Sub

    <System.ComponentModel.Browsable(False)> _
    <System.Obsolete("Accessing Setvalue is invalid", True)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides Function Setvalue(ByVal value As Double) As Boolean
      ' A virtual call through a base reference only writes "Collection" into the text and reports
      ' success; no member is changed.
      Me.Text = "Collection"
      Return True
    End Function

    <System.ComponentModel.Browsable(False)> _
    <System.Obsolete("Accessing SetInputType is invalid", True)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides Sub SetInputType(ByVal value As Enums.TextBoxInputType)
    End Sub

    <System.ComponentModel.Browsable(False)> _
    <System.Obsolete("Accessing SetDblFormat is invalid", True)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides Sub SetDblFormat(ByVal value As String)
    End Sub

    <System.ComponentModel.Browsable(False)> _
    <System.Obsolete("Accessing SetBackColorBad is invalid", True)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides Sub SetBackColorBad(ByVal value As System.Drawing.Color)
    End Sub

    <System.ComponentModel.Browsable(False)> _
    <System.Obsolete("Accessing SetBackColorGood is invalid", True)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides Sub SetBackColorGood(ByVal value As System.Drawing.Color)
    End Sub

    <System.ComponentModel.Browsable(False)> _
    <System.Obsolete("Accessing SetIntFormat is invalid", True)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides Sub SetIntFormat(ByVal value As String)
    End Sub

    <System.ComponentModel.Browsable(False)> _
    <System.Obsolete("Accessing SetRange is invalid", True)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides Sub SetRange(ByVal value As Structures.Range)
    End Sub

    <System.ComponentModel.Browsable(False)> _
    <System.Obsolete("Accessing SetState_BackColor is invalid", True)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Protected Overrides Sub SetState_BackColor()
    End Sub

    Protected Friend Overrides Sub SetState_Focus()
      ' Left callable so Accept and Cancel can still move focus to this collection's focus
      ' control.
      MyBase.SetState_Focus()
    End Sub

    <System.ComponentModel.Browsable(False)> _
    <System.Obsolete("Accessing SetState_ToolTip is invalid", True)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Protected Overrides Sub SetState_ToolTip()
    End Sub

    <System.ComponentModel.Browsable(False)> _
    <System.Obsolete("Accessing SetToolTipText is invalid", True)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides Sub SetToolTipText(ByVal value As String)
    End Sub

    <System.ComponentModel.Browsable(False)> _
    <System.Obsolete("Accessing SetToolTipText is invalid", True)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides Sub SetShowToolTip(ByVal value As Boolean)
    End Sub

#End Region

#Region " OVERRIDES DISABLED "

    Private Sub _TextBoxInput_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
      ' A member's text change runs TextBoxInput.OnTextChanged on the collection, which raises its
      ' own TextChanged and updates its bold state.
      MyBase.OnTextChanged(e)
    End Sub

    Private Sub _TextBoxInput__EvalueChanged(ByVal sender As Object, ByVal e As Core.EventArgs.TextBoxInputChangedEventArgs)
      ' Re-raises a member's value change as the collection's own event, with the member's args.
      MyBase.OnValueChanged(e)
    End Sub

    Private Sub _TextBoxInput__EAccepting(ByVal sender As Object, ByVal e As Core.EventArgs.TextBoxInputAcceptingEventArgs)
      ' The member's args object is passed on unchanged, so a collection subscriber setting Cancel
      ' or NewValue affects that member's Setvalue.
      MyBase.OnAccepting(e)
    End Sub

    Private Sub _TextBoxInput_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
      ' Keys.Enter and Keys.Return are the same value. Setting Handled makes the member's own
      ' OnKeyDown stop at its Handled check, so the key acts once, on the whole collection,
      ' instead of on the single member.
      Select Case e.KeyData
        Case Keys.Enter
          e.Handled = True
          Me.Accept()
        Case Keys.Escape
          e.Handled = True
          Me.Cancel()
      End Select
    End Sub

#End Region

#Region " PROPERTIES "

    Public Overrides ReadOnly Property AcceptRequired() As Boolean
      Get
        ' In Visual Basic, field initializers run after MyBase.New, so calls made while the base
        ' class is being constructed can find _List still Nothing.
        If Me._List Is Nothing Then Return False
        For Each tb As TextBoxInput In Me._List
          ' Pending as soon as any one member has a pending input.
          If tb.AcceptRequired Then Return True
        Next
        Return False
      End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.Obsolete("Accessing BackColorBad is invalid", True)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides ReadOnly Property BackColorBad() As System.Drawing.Color
      Get
        ' A fixed neutral colour, since the collection shows no single value to judge as good or
        ' bad.
        Return Color.White
      End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.Obsolete("Accessing BackColorGood is invalid", True)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides ReadOnly Property BackColorGood() As System.Drawing.Color
      Get
        Return Color.White
      End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.Obsolete("Accessing value is invalid", True)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides ReadOnly Property value() As Double
      Get
        ' Any read through a base-typed reference fails at runtime, because the collection has no
        ' single value.
        Throw New Exception("Accessing value is invalid")
      End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.Obsolete("Accessing ValueOutOfRange is invalid", True)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides ReadOnly Property ValueOutOfRange() As Boolean
      Get
        Throw New Exception("Accessing ValueOutOfRange is invalid")
      End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.Obsolete("Accessing ReadOnly is invalid", True)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property [ReadOnly]() As Boolean
      Get
        ' Declared with Overloads rather than Overrides, so this hides the base property only for
        ' callers typed as the collection; reading still works, writing throws.
        Return MyBase.ReadOnly
      End Get
      Set(ByVal value As Boolean)
        Throw New Exception("Accessing ReadOnly is invalid")
      End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.Obsolete("Accessing ShowToolTip is invalid", True)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides ReadOnly Property ShowToolTip() As Boolean
      Get
        Throw New Exception("Accessing ShowToolTip is invalid")
      End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.Obsolete("Accessing Range is invalid", True)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides ReadOnly Property Range() As Core.Structures.RangeF
      Get
        ' Blocks range reads just as the empty SetRange blocks range writes.
        Throw New Exception("Accessing Range is invalid")
      End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.Obsolete("Accessing IntFormat is invalid", True)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides ReadOnly Property IntFormat() As String
      Get
        Throw New Exception("Accessing IntFormat is invalid")
      End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.Obsolete("Accessing DblFormat is invalid", True)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides ReadOnly Property DblFormat() As String
      Get
        Throw New Exception("Accessing DblFormat is invalid")
      End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.Obsolete("Accessing InputFormat is invalid", True)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides ReadOnly Property InputFormat() As String
      Get
        Throw New Exception("Accessing InputFormat is invalid")
      End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.Obsolete("Accessing ToolTipText is invalid", True)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides ReadOnly Property ToolTipText() As String
      Get
        Throw New Exception("Accessing ToolTipText is invalid")
      End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.Obsolete("Accessing InputType is invalid", True)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides ReadOnly Property InputType() As Enums.TextBoxInputType
      Get
        Throw New Exception("Accessing InputType is invalid")
      End Get
    End Property

#End Region

  End Class

#End Region

#Region " ---BUTTON--- "

  ''' <summary>
  ''' Abstract base for buttons tied to one TextBoxInput: a click runs FunctionToDo, and Enabled and
  ''' Visible are computed from ButtonMode and the linked box's pending state.
  ''' </summary>
  <System.Diagnostics.DebuggerNonUserCode()> _
  <System.Drawing.ToolboxBitmap(GetType(Button))> _
 <System.Diagnostics.DebuggerDisplay("{ToString}")> _
 <System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
  Public MustInherit Class TextBoxInputButton
    Inherits ToolButtonBase
    Implements DALDATOR.Core.INTERFACEs.IToolEnabledProperty, DALDATOR.Core.INTERFACEs.IToolVisibleProperty

#Region " MUST IMPLEMENT "

    ''' <summary>
    ''' The action of the concrete button; exceptions are routed to the linked box's
    ''' HandleException, or with no box linked to the base click handler.
    ''' </summary>
    Protected MustOverride Sub FunctionToDo()

#End Region

#Region " FIELDS "

    ''' <summary>
    ''' The link is set through SetTextBoxInput, normally called by the box's SetAcceptButton,
    ''' SetCancelButton or SetFocusControl; it is Nothing while unlinked.
    ''' </summary>
    Friend WithEvents _TextBoxInput As TextBoxInput
    Dim _ButtonMode As Enums.TextBoxInputButtonMode

#End Region

#Region " INITIALIZE "

    Public Sub New()
      MyBase.New()
      ' By default the button stays visible but is enabled only while its box has a pending input.
      Me.SetButtonMode(Enums.TextBoxInputButtonMode.EnableByDifferentInput)
    End Sub

#End Region

#Region " OVERRIDES "

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
      If Me.IsDisposed Then Exit Sub
      ' Drops the box reference before base disposal; a second Dispose returns early.
      Me._TextBoxInput = Nothing
      MyBase.Dispose(disposing)
    End Sub

    Protected Overrides Sub Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
      Try
        Me.FunctionToDo()
      Catch ex As Exception When Me._TextBoxInput IsNot Nothing
        Me._TextBoxInput.HandleException(Me, ex)
      End Try
    End Sub

    Protected Overrides Sub SetState()
      ' Copies the computed, shadowing Enabled and Visible values into the base control's own
      ' properties, which are what actually show on screen.
      MyBase.Enabled = Me.Enabled
      MyBase.Visible = Me.Visible
      Me.Text = MyBase.Text
    End Sub

#End Region

#Region " PRIVATE "


#End Region

#Region " PUBLIC "

#Region " SHARED "

#Region " FUNCTIONS "

#End Region

#Region " SUB "

#End Region

#End Region

#Region " NON-SHARED "

#Region " ENABLE "

#Region " INSTANCE "

#Region " FUNCTIONS "


#End Region

#Region " SUB "

#End Region

#End Region

#End Region

#Region " EVENTS "

#End Region

#Region " PROPERTIES "

#Region " INSTANCE "

#Region " GET "
    Public Overridable Sub SetTextBoxInput(ByVal value As TextBoxInput)
      Me._TextBoxInput = value
    End Sub

    Public Overridable Sub SetButtonMode(ByVal value As Enums.TextBoxInputButtonMode)
      Me._ButtonMode = value
    End Sub

    Public Overridable ReadOnly Property ButtonMode() As Enums.TextBoxInputButtonMode
      Get
        Return Me._ButtonMode
      End Get
    End Property

    Public ReadOnly Property TextBoxInput() As TextBoxInput
      Get
        Return Me._TextBoxInput
      End Get
    End Property

#End Region

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overridable Shadows ReadOnly Property Enabled() As Boolean Implements INTERFACEs.IToolEnabledProperty.Enabled
      Get
        ' Unlinked buttons are always disabled. In EnableByDifferentInput mode the button is
        ' enabled only while the box's shown value differs from its committed one; every other
        ' mode enables it.
        If Me._TextBoxInput Is Nothing Then Return False
        Select Case Me.ButtonMode
          Case Enums.TextBoxInputButtonMode.EnableByDifferentInput
            Return Me._TextBoxInput.AcceptRequired
          Case Enums.TextBoxInputButtonMode.ShowByDifferentInput
            Return True
          Case Enums.TextBoxInputButtonMode.ShowAlways
            Return True
          Case Enums.TextBoxInputButtonMode.Programmable
            Return True
        End Select
        Return True
      End Get
    End Property


    Public Overridable Shadows ReadOnly Property Visible() As Boolean Implements INTERFACEs.IToolVisibleProperty.Visible
      Get
        ' ShowByDifferentInput hides the button until an input is pending. EnableByDifferentInput
        ' instead keeps it visible and controls only Enabled.
        If Me._TextBoxInput Is Nothing Then Return True 'When in designermode
        Select Case Me.ButtonMode
          Case Enums.TextBoxInputButtonMode.EnableByDifferentInput
            Return True
          Case Enums.TextBoxInputButtonMode.ShowByDifferentInput
            Return Me._TextBoxInput.AcceptRequired
          Case Enums.TextBoxInputButtonMode.ShowAlways
            Return True
          Case Enums.TextBoxInputButtonMode.Programmable
            Return True
        End Select
        Return True
      End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property Text() As String
      Get
        ' An unlinked button marks its text with an asterisk; for example, "OK" reads as "OK*"
        ' until a box is set.
        If Me._TextBoxInput Is Nothing Then
          Return String.Format("{0}*", MyBase.Text)
        End If
        Return MyBase.Text
      End Get
      Set(ByVal value As String)
        MyBase.Text = value
      End Set
    End Property

#End Region

#End Region

#End Region

#End Region

  End Class

#End Region

End Namespace
