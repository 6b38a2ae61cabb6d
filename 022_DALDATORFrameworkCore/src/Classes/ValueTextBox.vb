' Numeric input box built on MarkTextBox that keeps a Single, TempValue, in step with its text.
' Typing raises TextChanged, which cuts the text back one character at a time until it parses
' under Digits, then parses it into TempValue. Focus changes and setting changes work the other
' way and rewrite the text from TempValue using DblFormat. Each direction detaches its own handler
' while it writes, so the two paths do not re-enter each other.
Imports System.ComponentModel
Imports System.Exception
Imports System.Threading
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Structures

Namespace Classes
<DebuggerDisplay("{ToString}"), ToolboxBitmap("C:\DALDATOR\FrameWork\Core\Control\Resources\inputField16x16.png")>
Public Class ValueTextBox
  Inherits MarkTextBox


#Region "VARIABLES"
  ''' <summary>
  ''' Current numeric value, changed through SetTempValue, which cuts it to at most Digits decimals.
  ''' </summary>
  Private _TempValue As Single
  Private _digits As Integer
  Private _minusAllowed As Integer
  Private _inputMode As TextBoxInputMode
  Private _range As RangeF

  Private _showToolTip As Boolean
  Private _toolTipText As String
  Private _toolTip As ToolTip


  ''' <summary>
  ''' Key from the last KeyDown. The next text correction reads it and clears it, so it affects only
  ''' one edit.
  ''' </summary>
  Private _e As KeyEventArgs
#End Region

#Region "NEW"
  Public Sub New()
    MyBase.New()

    SetMinusAllowed(True)
    SetDigits(1)

    Basics.InitToolTip(_toolTip)
    SetShowToolTip(True)
    SetToolTipText("")
  End Sub
#End Region

#Region "HANDLE EVENT"
  ''' <summary>
  ''' While the box has focus, the correction is queued to the thread pool and marshalled back with
  ''' Invoke, so it runs after this TextChanged returns instead of inside it.
  ''' </summary>
  Private Sub TextBox_TextChanged(sender As Object, e As EventArgs) Handles Me.TextChanged
    If Focused Then
      ThreadPool.QueueUserWorkItem(Sub() setStateText__OnTextChanged_Method(), Nothing)
    Else
      setStateText__OnTextChanged_Method()
    End If
  End Sub
  Private Sub ValueTextBox__TempValueChanged(sender As Object, e As EventArgs) Handles Me._TempValueChanged
    setStateText__TempValue()
  End Sub
  ''' <summary>
  ''' Entering or leaving the box reformats the text from TempValue, e.g. TempValue 2 with Digits 2
  ''' shows 2 formatted as "0.00".
  ''' </summary>
  Private Sub ValueTextBox_GotFocus(sender As Object, e As EventArgs) Handles Me.GotFocus
    setStateText__TempValue()
  End Sub
  Private Sub ValueTextBox_LostFocus(sender As Object, e As EventArgs) Handles Me.LostFocus
    setStateText__TempValue()
  End Sub
  Private Sub ValueTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
    _e = e
  End Sub
#End Region

#Region "RAISE EVENT"
#Region "_TempValueChanged"
  Public Event _TempValueChanged(sender As Object, e As EventArgs)
  <DebuggerNonUserCode>
  Protected Overridable Sub OnTempValueChanged(e As EventArgs)
    RaiseEvent _TempValueChanged(Me, e)
  End Sub
#End Region
#Region "_inputModeChanged"
  Public Event _InputModeChanged(sender As Object, e As EventArgs)
  <DebuggerNonUserCode>
  Protected Overridable Sub OnInputModeChanged(e As EventArgs)
    RaiseEvent _InputModeChanged(Me, e)
  End Sub
#End Region
#Region "_RangeChanged"
  Public Event _RangeChanged(sender As Object, e As EventArgs)
  <DebuggerNonUserCode>
  Protected Overridable Sub OnRangeChanged(e As EventArgs)
    RaiseEvent _RangeChanged(Me, e)
  End Sub
#End Region
#Region "_digitsChanged"
  Public Event _DigitsChanged(sender As Object, e As EventArgs)
  <DebuggerNonUserCode>
  Protected Overridable Sub OnDigitsChanged(e As EventArgs)
    RaiseEvent _DigitsChanged(Me, e)
  End Sub
#End Region
#Region "_minusAllowedChanged"
  Public Event _MinusAllowedChanged(sender As Object, e As EventArgs)
  <DebuggerNonUserCode>
  Protected Overridable Sub OnMinusAllowedChanged(e As EventArgs)
    RaiseEvent _MinusAllowedChanged(Me, e)
  End Sub
#End Region
#End Region

#Region "SET STATE"
  ''' <summary>
  ''' When reached from the thread pool it switches to the UI thread before touching Text, and any
  ''' failure goes to Basics.HandleException.
  ''' </summary>
  Private Sub setStateText__OnTextChanged_Method()
    If InvokeRequired Then
      Try
        Invoke(New ThreadStart(AddressOf setStateText__OnTextChanged))
      Catch ex As System.Exception
        Basics.HandleException(Me, ex)
      End Try
    Else
      setStateText__OnTextChanged()
    End If
  End Sub
  ''' <summary>
  ''' TextChanged is detached while Text is set, so the formatted value is not fed back through the
  ''' correction path; Finally reattaches it even on the text-mode return.
  ''' </summary>
  Private Sub setStateText__TempValue()
    Try
      RemoveHandler TextChanged, AddressOf TextBox_TextChanged
      If Digits < 0 Then
        ' Text mode keeps the typed text as it is.
        Return
      Else
        Text = TempValue.ToString(DblFormat)
      End If
    Finally
      AddHandler TextChanged, AddressOf TextBox_TextChanged
    End Try
  End Sub
  ''' <summary>
  ''' Turns both "." and "," into the separator from Basics.GetCommaString and strips a forbidden
  ''' leading minus. It then loops through Check_Char and Corrige_Char, dropping the last character
  ''' until the text is accepted, writes the text back and updates TempValue.
  ''' </summary>
  Private Sub setStateText__OnTextChanged()
    If Digits < 0 Then Return
    Try
      Dim e As KeyEventArgs = _e
      _e = Nothing

      Dim sellengt As Integer = SelectionStart

      RemoveHandler TextChanged, AddressOf TextBox_TextChanged

      Dim tempVal As String = Text
      Dim CommaString As String = Basics.GetCommaString

      If tempVal.Contains(".") OrElse tempVal.Contains(",") Then
        tempVal = tempVal.Replace(".", CommaString)
        tempVal = tempVal.Replace(",", CommaString)
      End If

      ' Corrige if "-" or "" or "value" 
      If Not MinusAllowed AndAlso tempVal.StartsWith("-") Then tempVal = tempVal.TrimStart("-"c)

' The checks are skipped, forcing a trim, when the box is not focused and the text ends with the
' separator, so a trailing "3," left on leaving becomes "3".
Check_Char:
      ' SI('NOK') DANS '(ANY)' >>> DELETE CHAR
      ' ********************************************

      If Not (Not Focused AndAlso tempVal.EndsWith(CommaString)) Then
        If Digits < 0 Then
          GoTo Paste_Text
        End If

        If Digits = 0 AndAlso Integer.TryParse(tempVal, Nothing) Then
          GoTo Paste_Text
        End If

        ' Example with Digits 1 and separator ".": "1.25" parses but has 2 decimals, so it is cut
        ' to "1.2" with a beep and checked again.
        If Digits > 0 AndAlso Single.TryParse(tempVal, Nothing) Then
          If getDigitsFromString(tempVal) > Digits Then
            GoTo Corrige_Char
          End If
          GoTo Paste_Text
        End If

        ' Empty text, a lone "-" and "0" are accepted as partial input; because empty text is
        ' accepted here, the trimming loop ends.
        If tempVal = "" Then
          GoTo Paste_Text
        End If
        If tempVal = "-" Then
          GoTo Paste_Text
        End If
        If tempVal = "0" Then
          GoTo Paste_Text
        End If
      End If

' Drops the last character and retries, e.g. with Digits 0 "1.5" becomes "1." and then "1".
Corrige_Char:
      ' ********************************************

      tempVal = Mid(tempVal, 1, tempVal.Length - 1)
      If Focused Then My.Computer.Audio.PlaySystemSound(Media.SystemSounds.Beep)
      GoTo Check_Char

Paste_Text:
      ' Paste text in textbox
      Text = tempVal
      If Focused Then
        ' After Delete the caret stays where the Text assignment left it; otherwise it returns to
        ' its old position, clamped to the new length.
        If e IsNot Nothing AndAlso e.KeyData = Keys.Delete Then

        Else
          Dim highlatedkeys As Boolean = False
          SelectionStart = Math.Min(sellengt, tempVal.Length)
        End If
      End If

    Finally
      AddHandler TextChanged, AddressOf TextBox_TextChanged
    End Try

    setStateTempValue()
  End Sub
  ''' <summary>
  ''' Counts the characters after the first separator, or returns -1 when there is none: "12.5"
  ''' gives 1, "12" gives -1.
  ''' </summary>
  Private Function getDigitsFromString(ByVal str As String) As Integer
    Dim i As Integer = str.IndexOf(Basics.GetCommaString)
    If i = -1 Then Return -1
    Return str.Length - (i + 1)
  End Function
  ''' <summary>
  ''' Parses Text into TempValue, or 0 when it doesn't parse or in text mode. Only this class's
  ''' TempValue handler is detached, so the text being typed is not reformatted mid-edit while other
  ''' subscribers still get the event.
  ''' </summary>
  Private Sub setStateTempValue()
    Try
      RemoveHandler _TempValueChanged, AddressOf ValueTextBox__TempValueChanged
      If Digits < 0 Then
        SetTempValue(0)
      Else
        Dim val As Single = 0
        If Single.TryParse(Text, val) Then
          val = ccSingle(val)
        Else
          val = 0
        End If
        SetTempValue(val)
      End If
    Finally
      AddHandler _TempValueChanged, AddressOf ValueTextBox__TempValueChanged
    End Try
  End Sub

  ''' <summary>
  ''' With no custom text the tooltip shows the range bounds; turning tooltips off removes every tip
  ''' of this ToolTip.
  ''' </summary>
  Private Sub setStateToolTip()
    If ShowToolTip Then
      If String.IsNullOrEmpty(ToolTipText) Then
        _toolTip.SetToolTip(Me, String.Format("Min={0}, Max={1}", Range.Min, Range.Max))
      Else
        _toolTip.SetToolTip(Me, ToolTipText)
      End If
    Else
      _toolTip.RemoveAll()
    End If
  End Sub
#End Region

#Region "FUNCTION"
  ''' <summary>
  ''' Rounds only when the value's own string has more decimals than Digits, by formatting with
  ''' DblFormat and converting back, e.g. 1.256 with Digits 2 gives 1.26; a string without the
  ''' separator passes unchanged.
  ''' </summary>
  Friend Function ccSingle(ByVal sng As Single) As Single
    If getDigitsFromString(sng.ToString) > Digits Then
      sng = CSng(sng.ToString(DblFormat))
    End If
    Return sng
  End Function
#End Region

#Region "SET"
  ''' <summary>
  ''' The equality test uses the unrounded value, so a value that rounds to the current one still
  ''' raises the event.
  ''' </summary>
  Public Overridable Sub SetTempValue(value As Single)
    If _TempValue = value Then Return
    _TempValue = ccSingle(value)
    OnTempValueChanged(EventArgs.Empty)
  End Sub
  ''' <summary>
  ''' Values above 2 throw. The sign of the value chooses the mode, then TempValue is parsed again
  ''' from the text and the text is rewritten in the new format.
  ''' </summary>
  Public Overridable Sub SetDigits(value As Integer)
    If _digits = value AndAlso Digits = value Then Return
    If value > 2 Then Throw New Exception("The function Single.ToParse(string, out) returns maximum 2 digits")
    _digits = value
    Select Case _digits
      Case Is < 0
        SetInputMode(TextBoxInputMode.Txt)
      Case 0
        SetInputMode(TextBoxInputMode.Int)
      Case Is > 0
        SetInputMode(TextBoxInputMode.Sng)
    End Select
    setStateTempValue()
    setStateText__TempValue() ' TempValue changed
    OnDigitsChanged(EventArgs.Empty)
  End Sub
  ''' <summary>
  ''' Runs the text correction at once, so an existing leading minus is removed when it becomes
  ''' forbidden.
  ''' </summary>
  Public Overridable Sub SetMinusAllowed(value As Boolean)
    If _minusAllowed = value Then Return
    _minusAllowed = value
    setStateText__OnTextChanged()
    OnMinusAllowedChanged(EventArgs.Empty)
  End Sub

  Public Overridable Sub SetInputMode(value As TextBoxInputMode)
    If _inputMode = value Then Return
    _inputMode = value
    setStateTempValue()
    setStateText__TempValue()
    OnInputModeChanged(EventArgs.Empty)
  End Sub
  ''' <summary>
  ''' The range is never applied to the value; it feeds the tooltip and TempValueOnTrack. Raising
  ''' TextChanged and TempValueChanged makes the correction and the text rewrite run again.
  ''' </summary>
  Public Overridable Sub SetRange(value As RangeF)
    If _range = value Then Return
    _range = value
    setStateToolTip()
    OnTextChanged(EventArgs.Empty)
    OnTempValueChanged(EventArgs.Empty)
    OnRangeChanged(EventArgs.Empty)
  End Sub

  Public Overridable Sub SetShowToolTip(value As Boolean)
    If _showToolTip = value Then Return
    _showToolTip = value
    setStateToolTip()
  End Sub
  Public Overridable Sub SetToolTipText(value As String)
    If _toolTipText = value Then Return
    _toolTipText = value
    setStateToolTip()
  End Sub
#End Region

#Region "GET"
  ''' <summary>
  ''' Builds the format from Digits: "" for text, "0" for integers, else "0." with one zero per
  ''' digit, e.g. Digits 2 gives "0.00".
  ''' </summary>
  <Category("inputProperties")>
  Public Overridable ReadOnly Property DblFormat As String
    Get
      Select Case Digits
        Case Is < 0
          Return ""
        Case 0
          Return "0"
        Case Else
          Dim returnVal As String = "0."
          For i As Integer = 1 To Digits
            returnVal &= "0"
          Next
          Return returnVal
      End Select
    End Get
  End Property
#End Region

#Region "PROPERTIES"
  <Category("inputProperties")>
  Public Overridable Property TempValue As Single
    Get
      Return _TempValue
    End Get
    Set(value As Single)
      SetTempValue(value)
    End Set
  End Property

  ''' <summary>
  ''' Worked out from InputMode, not stored: Txt gives -1, Int gives 0, and any other mode gives
  ''' _digits but at least 1.
  ''' </summary>
  <Category("inputProperties")>
  Public Overridable Property Digits As Integer ' 2 (1.00) 1 (1.1) 0 (1)
    Get
      Select Case InputMode
        Case TextBoxInputMode.Txt : Return -1
        Case TextBoxInputMode.Int : Return 0
        Case Else
          If _digits < 1 Then Return 1
          Return _digits
      End Select
    End Get
    Set(value As Integer)
      SetDigits(value)
    End Set
  End Property

  <Category("inputProperties")>
  Public Overridable Property MinusAllowed As Boolean
    Get
      Return CBool(_minusAllowed)
    End Get
    Set(value As Boolean)
      SetMinusAllowed(value)
    End Set
  End Property

  <Category("inputProperties")>
  Public Overridable Property InputMode As TextBoxInputMode
    Get
      Return _inputMode
    End Get
    Set(value As TextBoxInputMode)
      SetInputMode(value)
    End Set
  End Property

  <Category("inputProperties")>
  Public Overridable Property Range As RangeF
    Get
      Return _range
    End Get
    Set(value As RangeF)
      SetRange(value)
    End Set
  End Property

  ''' <summary>
  ''' True when the range contains TempValue; TempValueOutOfRange is its negation.
  ''' </summary>
  <Category("inputProperties")>
  Public Overridable ReadOnly Property TempValueOnTrack As Boolean
    Get
      Return _range.Contains(TempValue)
    End Get
  End Property

  <Category("inputProperties")>
  Public Overridable ReadOnly Property TempValueOutOfRange As Boolean
    Get
      Return Not TempValueOnTrack
    End Get
  End Property

  <Category("inputProperties")>
  Public Overridable Property ShowToolTip As Boolean
    Get
      Return _showToolTip
    End Get
    Set(value As Boolean)
      SetShowToolTip(value)
    End Set
  End Property

  <Category("inputProperties")>
  Public Overridable Property ToolTipText As String
    Get
      Return _toolTipText
    End Get
    Set(value As String)
      SetToolTipText(value)
    End Set
  End Property

#End Region

End Class
End Namespace
