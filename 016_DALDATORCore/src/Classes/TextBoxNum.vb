' Numeric text box that accepts double or integer input, checks the parsed number against a range,
' and paints the background with a good or bad color to show the result. OnKeyPress filters
' keystrokes, and each text change recolors the box through SetState_BackColor. Leaving the box,
' or changing the type or a format, rewrites the text by parsing it with value and printing it
' with InputFormat. Each setter stores its field only when the new value differs, then refreshes
' just the state it affects, marshalling to the UI thread through Invoke when needed. Code does
' not assign Text directly; values go in through Setvalue.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures

Namespace Classes
<ProgId("DALDATOR.TextBoxMark")> _
<ClassInterface(ClassInterfaceType.AutoDual)> _
<DebuggerDisplay("{ToString}")> _
<TypeConverter(GetType(ExpandableObjectConverter))> _
<DebuggerDisplay("{ToString}")> _
Partial Public Class TextBoxNum
    Inherits MarkTextBox
	''' <summary>
	''' Accepted bounds, set only through SetRange; a Range is converted by RoundF before it is
	''' stored here.
	''' </summary>
	Private _Range As RangeF

	''' <summary>
	''' Separator that replaces a typed '.' or ','; it is read once at construction from
	''' GetCommaString, and OnKeyPress uses it to allow only one separator per text.
	''' </summary>
	Private _CommaString As String
	Private _InputType As TextBoxInputType
    Private _IntFormat As String
    Private _DblFormat As String
    Private _BackColorGood As Color
    Private _BackColorBad As Color
    Private _ToolTip As ToolTip
    Private _ToolTipText As String
    Private _ShowToolTip As Boolean
#Region "CTOR"
    Public Sub New()
        CreateInstance(TextBoxInputType.Dbl)
    End Sub
    Public Sub New(vInputType As TextBoxInputType)
        CreateInstance(vInputType)
    End Sub
    ''' <summary>
    ''' Order matters: the tooltip is initialised before SetShowToolTip runs SetState_ToolTip, and
    ''' the final Setvalue(0) writes the first text with the format already chosen, e.g. "0.0" in
    ''' the default double mode.
    ''' </summary>
    Private Sub CreateInstance(ByVal vInputType As TextBoxInputType)
        MyBase.Name = Me.GetType.Name

        _CommaString = GetCommaString()
        InitToolTip(_ToolTip)
        SetShowToolTip(True)
        SetBackColorGood(Color.LightGreen)
        SetBackColorBad(Color.LightPink)
        SetInputType(vInputType)
        ' The default range is 0 to 10, passed as a Range and so converted through the RoundF
        ' overload.
        SetRange(New Range(0, 10))

		Setvalue(0)

	End Sub
#End Region
#Region "Events"

    ''' <summary>
    ''' Recolors on every change of text, whether typed or written by Setvalue or the format
    ''' refresh.
    ''' </summary>
    Protected Overrides Sub OnTextChanged(ByVal e As System.EventArgs)
        MyBase.OnTextChanged(e)
        Try
            SetState_BackColor()
        Catch ex As Exception
            HandleException(Me, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Normalizes the typed text on leaving, e.g. "3" becomes "3.0" under the default double
    ''' format.
    ''' </summary>
    Protected Overrides Sub OnLeave(ByVal e As System.EventArgs)
        MyBase.OnLeave(e)
        Try
            SetState_TextFormat_xxxxxxx()
        Catch ex As Exception
            HandleException(Me, ex)
        End Try
    End Sub
    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        ' Enter always passes through unfiltered.
        If e.KeyChar = ChrW(Keys.Enter) Then Exit Sub
        ' An input type with no allowed list leaves every key unfiltered.
        If LigalCharsArray.Length = 0 Then Exit Sub

        If Not LigalCharsArray.Contains(e.KeyChar) Then
            e.Handled = True
            Beep()
        End If

        ' Both separator keys are turned into _CommaString, so the user can press either one.
        If e.KeyChar = "." Or e.KeyChar = "," Then e.KeyChar = _CommaString

        ' With nothing selected, a second separator is refused, and a minus is refused if one
        ' already exists or if any text is present. A minus therefore only goes into an empty box,
        ' e.g. typing '-' after "12" is blocked; a selection skips these checks.
        If e.KeyChar = _CommaString And MyBase.Text.IndexOf(_CommaString) <> -1 And Me.SelectedText.Length = 0 Then
            e.Handled = True
        ElseIf e.KeyChar = "-" And MyBase.Text.IndexOf("-") <> -1 And Me.SelectedText.Length = 0 Then
            e.Handled = True
        ElseIf e.KeyChar = "-" And MyBase.Text.Length > 0 And Me.SelectedText.Length = 0 Then
            e.Handled = True
        End If
    End Sub

#End Region

#Region "SETTERs"
    ''' <summary>
    ''' Each setter returns early on an unchanged value, so only a real change triggers a refresh.
    ''' </summary>
    Public Overridable Sub SetBackColorGood(ByVal value As Color)
		If _BackColorGood = value Then Exit Sub
        _BackColorGood = value
        SetState_BackColor()
    End Sub
    Public Overridable Sub SetBackColorBad(ByVal value As Color)
		If _BackColorBad = value Then Exit Sub
        _BackColorBad = value
        SetState_BackColor()
    End Sub
    Public Overridable Sub SetDblFormat(ByVal value As String)
		If _DblFormat = value Then Exit Sub
        _DblFormat = value
        SetState_TextFormat_xxxxxxx()
    End Sub
    Public Overridable Sub SetIntFormat(ByVal value As String)
		If _IntFormat = value Then Exit Sub
        _IntFormat = value
        SetState_TextFormat_xxxxxxx()
    End Sub
    Public Overridable Sub SetToolTipText(ByVal value As String)
		If _ToolTipText = value Then Exit Sub
        _ToolTipText = value
        SetState_ToolTip()
    End Sub
    Public Overridable Sub SetRange(ByVal value As Range)
        ' Delegates after RoundF, so the equality check and the refresh live only in the RangeF
        ' overload.
        SetRange(value.RoundF)
    End Sub
    Public Sub SetRange(ByVal value As RangeF)
        If _Range = value Then Exit Sub
        _Range = value
        ' The range drives both the color check and the default tooltip text, so both are
        ' refreshed.
        SetState_BackColor()
        SetState_ToolTip()
    End Sub
    Public Overridable Sub SetInputType(ByVal value As TextBoxInputType)
		If _InputType = value Then Exit Sub
        _InputType = value
        ' Switching the type changes InputFormat, so the text is reprinted, e.g. "2.6" becomes "3"
        ' in Int mode with the default "0" format.
        SetState_TextFormat_xxxxxxx()
    End Sub
    Public Overridable Function Setvalue(ByVal value As Double) As Boolean
        ' The value is written with the current format, then formatted again and marked. True
        ' when the text changed.
        Dim oldText As String = MyBase.Text
        MyBase.Text = value.ToString(InputFormat)
        SetState_TextFormat_xxxxxxx()
        MarkText()
        Return MyBase.Text <> oldText
    End Function
    Public Overridable Sub SetShowToolTip(ByVal value As Boolean)
        If _ShowToolTip = value Then Exit Sub
        _ShowToolTip = value
        SetState_ToolTip()
    End Sub
#End Region

#Region "SETTER_STATES"
    Protected Overridable Sub SetState_BackColor()
        ' Without a top-level control the work runs directly; with one, a call from another thread
        ' is marshalled to the UI thread and this call returns.
        If (Not Me.TopLevelControl Is Nothing) AndAlso Me.InvokeRequired Then
            Invoke(New System.Threading.ThreadStart(AddressOf SetState_BackColor))
            Exit Sub
        End If
        ' Range and value are both multiplied by the factor GetFactorFromFormat takes from the
        ' current format, so the containment test runs at that scale.
        Dim vFactor As Integer = InputFormatFactor
        'Note: higher values of value were blowing here
        Dim vValue As Double = value
        ' Values outside the Integer range are marked bad at once, before any scaling.
        If vValue > Integer.MaxValue OrElse vValue < Integer.MinValue Then
            Me.BackColor = BackColorBad
			Exit Sub
        End If
        ' Unparsable text reads as 0, so a lone "-" gets the good color in the default 0 to 10
        ' range.
        If (Range * vFactor).Contains(vValue * vFactor) Then
            Me.BackColor = BackColorGood
        Else
            Me.BackColor = BackColorBad
        End If
    End Sub
    Protected Overridable Sub SetState_ToolTip()
        ' Does nothing until a tooltip exists.
        If _ToolTip Is Nothing Then Exit Sub
        If (Not Me.TopLevelControl Is Nothing) AndAlso Me.InvokeRequired Then
            Invoke(New System.Threading.ThreadStart(AddressOf SetState_ToolTip))
            Exit Sub
        End If
        ' RemoveAll clears every tooltip held by this ToolTip component, not only this control's.
        If ShowToolTip Then
            _ToolTip.SetToolTip(Me, ToolTipText)
        Else
            _ToolTip.RemoveAll()
        End If
    End Sub
    Protected Overridable Sub SetState_TextFormat_xxxxxxx()
        If (Not Me.TopLevelControl Is Nothing) AndAlso Me.InvokeRequired Then
            Invoke(New System.Threading.ThreadStart(AddressOf SetState_TextFormat_xxxxxxx))
            Exit Sub
        End If
        ' Round trip: unparsable text becomes the formatted zero, e.g. "abc" turns into "0.0" in
        ' double mode.
        MyBase.Text = value.ToString(InputFormat)
    End Sub
#End Region

#Region "FUNCs"
    Public Overridable Function HandleException(sender As Object, ex As Exception) As Boolean
        ' Wraps the error in ExConsoleException and hands it to Basics.HandleException; always
        ' returns False.
        Basics.HandleException(Me, New ExConsoleException(ex))
        Return False
    End Function
#End Region

    Public Overrides Function ToString() As String
        ' The suffix is F in double mode and n otherwise, e.g. a double box showing 3 gives
        ' "value=3F, Min=..., Max=...".
        Return String.Format("value={0}{3}, Min={1}, Max={2}", value, Range.Min, Range.Max, IIf(InputType = TextBoxInputType.Dbl, "F", "n"))
    End Function

#Region "Getters"
    Public Overridable ReadOnly Property value As Double
		Get
            Dim vRet As Double = 0
            ' Parses under the current culture; any failure, including empty text, leaves 0.
            Double.TryParse(MyBase.Text, vRet)
            vRet = vRet
            Return vRet
        End Get
    End Property
    <DebuggerNonUserCode()>
    Public Overridable ReadOnly Property Range As RangeF
		Get
			Return _Range
		End Get
	End Property
    <DebuggerNonUserCode()>
    Public Overridable ReadOnly Property LigalCharsArray As Char()
		Get
			Select Case InputType
                ' Backspace is listed so deleting passes the filter; Int mode omits both
                ' separators.
                Case TextBoxInputType.Dbl : Return {","c, "."c, "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "-"c, ChrW(Keys.Back)}
                Case TextBoxInputType.Int : Return {"0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "-"c, ChrW(Keys.Back)}
			End Select
			' Empty for any other input type, which turns key filtering off.
			Return {}
		End Get
	End Property
    <DebuggerNonUserCode()>
    Public Overridable ReadOnly Property BackColorBad As Color
		Get
			Return _BackColorBad
		End Get
	End Property
    <DebuggerNonUserCode()>
    Public Overridable ReadOnly Property BackColorGood As Color
		Get
			Return _BackColorGood
		End Get
	End Property
    <DebuggerNonUserCode()>
    Public Overridable ReadOnly Property InputType As TextBoxInputType
		Get
			Return _InputType
		End Get
	End Property
    <DebuggerNonUserCode()>
    Public Overridable ReadOnly Property InputFormat As String
		Get
			Select Case InputType
                Case TextBoxInputType.Dbl : Return DblFormat
                Case TextBoxInputType.Int : Return IntFormat
			End Select

			' An empty format makes Double.ToString use general formatting.
			Return ""
		End Get
	End Property
	Public ReadOnly Property InputFormatFactor As Integer
		Get
			Return GetFactorFromFormat(InputFormat)
		End Get
	End Property

    Public Overridable ReadOnly Property IntFormat As String
        Get
            Dim vRet As String = _IntFormat
            ' Falls back to "0" when unset or empty, so integers print rounded with no decimals.
            If String.IsNullOrEmpty(_IntFormat) Then vRet = "0"
            Return vRet
		End Get
	End Property
	Public Overridable ReadOnly Property DblFormat As String
        Get
            Dim vRet As String = _DblFormat
            ' Falls back to one decimal place.
            If String.IsNullOrEmpty(_DblFormat) Then vRet = "0.0"
            Return vRet
        End Get
    End Property
    Public Overridable ReadOnly Property ToolTipText As String
        Get
            Dim vRet As String = _ToolTipText
            ' Without explicit text, the tooltip shows the range, e.g. "0..10" for the default.
            If String.IsNullOrEmpty(_ToolTipText) Then
                With Range
                    vRet = String.Format("{0}..{1}", .Min, .Max)
                End With

            End If
            Return vRet
        End Get
    End Property
    <DebuggerNonUserCode()>
    Public Overridable ReadOnly Property ShowToolTip As Boolean
        Get
            Return _ShowToolTip
        End Get
    End Property

#End Region

    ''' <summary>
    ''' The setter carries an Obsolete error mark that directs callers to Setvalue; the property is
    ''' also hidden from the designer and from serialization.
    ''' </summary>
    <Browsable(False)> _
    <EditorBrowsable(EditorBrowsableState.Always)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get

        <Browsable(False)> _
        <EditorBrowsable(EditorBrowsableState.Never)> _
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        <Obsolete("Accessing this property is invalid, use insteade Setvalue(Double value) Property", True)> _
        Set(ByVal value As String)
            MyBase.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Kept out of designer serialization; otherwise it passes straight through.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Overrides Property MaxLength() As Integer
		Get
			Return MyBase.MaxLength
		End Get
		Set(ByVal value As Integer)
			MyBase.MaxLength = value
		End Set
	End Property

    #Region "Operator Overloader"

    ''' <summary>
    ''' Comparisons use the parsed values, so boxes showing "2.0" and "2" are equal.
    ''' </summary>
    Public Shared Operator =(ByVal obj1 As TextBoxNum, ByVal obj2 As TextBoxNum) As Boolean
        Return obj1.value = obj2.value
    End Operator
    Public Shared Operator <>(ByVal obj1 As TextBoxNum, ByVal obj2 As TextBoxNum) As Boolean
        Return Not obj1 = obj2
    End Operator
    Public Shared Operator >(ByVal obj1 As TextBoxNum, ByVal obj2 As TextBoxNum) As Boolean
        Return obj1.value > obj2.value
    End Operator
    Public Shared Operator <(ByVal obj1 As TextBoxNum, ByVal obj2 As TextBoxNum) As Boolean
        Return obj1.value < obj2.value
    End Operator
    ''' <summary>
    ''' These arithmetic operators return whether the result is nonzero, not a number: a box showing
    ''' 2 minus 2 gives False, and 2 / 0 is infinity and so gives True.
    ''' </summary>
    Public Shared Operator +(ByVal obj As TextBoxNum, ByVal value As Double) As Boolean
		Return Not (obj.value + value = 0)
	End Operator
    Public Shared Operator -(ByVal obj As TextBoxNum, ByVal value As Double) As Boolean
		Return Not (obj.value - value = 0)
	End Operator
    Public Shared Operator *(ByVal obj As TextBoxNum, ByVal value As Double) As Boolean
		Return Not (obj.value * value = 0)
	End Operator
    Public Shared Operator /(ByVal obj As TextBoxNum, ByVal value As Double) As Boolean
		Return Not (obj.value / value = 0)
	End Operator

	#End Region

	Public Sub ResetFocuseVARS()
		' Clears both focus flags together.
		_TextBoxEnter = False
        _Focused = False
	End Sub


End Class
End Namespace
