Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Drawing.Font
Imports System.Drawing
Imports System.Math
Imports DALDATOR.Framework.Core.Basics


Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.EventArgs
Imports System.Threading

Namespace Classes
#If False Then ' TextBoxInput is built from 016_DALDATORCore/src/Classes/TextBoxInput.vb
<System.Drawing.ToolboxBitmap("C:\DALDATOR\FrameWork\Core\Control\Resources\InputField16x16.png")> _
<System.ComponentModel.DefaultEvent("_EAccepting")> _
Public Class TextBoxInput
    Inherits TextBoxNum


    ''' <summary>
    ''' Committed value. The base value holds the pending input, and AcceptRequired compares the
    ''' two.
    ''' </summary>
    Friend _value As Double
    ''' <summary>
    ''' While True, the overridden value property returns BackgroundValue. It is raised only around
    ''' the base styling calls, so the base colours and formats by the pending input.
    ''' </summary>
    Friend _BasevalueRequired As Boolean
    ''' <summary>
    ''' Set during OnLeave when text is present, so leaving the box does not reformat what the user
    ''' typed.
    ''' </summary>
    Friend _IgnoreFormatting As Boolean
    ''' <summary>
    ''' Setvalue reads and clears this flag. While it is True, Setvalue does not skip an unchanged
    ''' value.
    ''' </summary>
    Friend _TotalRangeChanged As Boolean
    Friend _AcceptButton As TextBoxInputAcceptButton
    Friend _CancelButton As TextBoxInputCancelButton
    Friend WithEvents _FocusControl As Control
    


    ''' <summary>
    ''' Enter and Escape act only if the base left the key unhandled. A failure restores the
    ''' committed value through HandleException.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyDown(e)
        If Not e.Handled Then
            Try
                Select Case e.KeyData
                    Case Keys.Enter : Accept()
                    Case Keys.Escape : Cancel()
                End Select
            Catch ex As Exception
                HandleException(Me, ex)
            End Try
        End If
    End Sub


    Protected Overrides Sub OnTextChanged(ByVal e As System.EventArgs)
        Call MyBase.OnTextChanged(e)
        SetState_TextFont()
    End Sub

    Protected Overrides Sub OnLeave(ByVal e As System.EventArgs)
        ' With empty text the flag stays False, so the base may format normally on leave.
        _IgnoreFormatting = Not String.IsNullOrEmpty(MyBase.Text)
        MyBase.OnLeave(e)
        _IgnoreFormatting = False

    End Sub


    Public Overridable Sub Accept()
        ' Setvalue compares BackgroundValue with _value, commits it and raises the events.
        Setvalue(BackgroundValue)
        SetState_Focus()
    End Sub


    Public Overridable Sub Cancel()
        ' The value property returns _value here, because _BasevalueRequired is False outside the
        ' styling calls. So the pending value is overwritten by the committed one, AcceptRequired
        ' becomes False and the font returns to regular.
        SetBackgroundValue(value)
        SetState_Focus()
        SetState_TextFont()
    End Sub


    Friend Sub SetBackgroundValue(ByVal value As Double)
        MyBase.Setvalue(value)
    End Sub


    Public Overrides Sub Setvalue(ByVal value As Double)
        Dim TotalRangeChanged As Boolean = Me._TotalRangeChanged
        _TotalRangeChanged = False
        ' Skips events when the value matches both the committed and the pending value, unless a
        ' range change forces the full path.
        If (Not TotalRangeChanged) AndAlso _value = value AndAlso BackgroundValue = value Then
            SetState_TextFont()
        Else
            ' The candidate is written as pending first, so Accepting handlers see it in
            ' BackgroundValue.
            SetBackgroundValue(value)
            Dim ea As New Framework.Core.EventArgs.TextBoxInputAcceptingEventArgs(value, Me)
            Try
                Try
                    ' A handler may veto by setting Cancel, which reverts to the committed value.
                    ' Exit Sub inside Try still runs the Finally font refresh.
                    OnAccepting(ea)
                    If ea.Cancel Then
                        Cancel()
                        Exit Sub
                    End If
                Catch ex As Exception
                    ' A handler that set Cancel and then threw still gets the revert before the
                    ' exception propagates.
                    If ea.Cancel Then Cancel()
                    Throw ex
                End Try
            Finally
                SetState_TextFont()
            End Try
            ' Rounds through InputFormat. If InputFormat were "0.00", a NewValue of 1.2345 formats
            ' to "1.23" and parses back to 1.23. Committed and pending become equal, so
            ' AcceptRequired is False when ValueChanged fires.
            _value = CDbl(ea.NewValue.ToString(InputFormat))
            SetBackgroundValue(_value)
            SetState_TextFont()
            OnValueChanged(New Framework.Core.EventArgs.TextBoxInputChangedEventArgs(Me))
        End If
    End Sub


    Public Overrides Sub SetRange(ByVal value As Range)
        ' Compares against the rounded range, so a range that rounds to the current one is
        ' ignored.
        If Range = value.RoundF Then Exit Sub
        MyBase.SetRange(value)
    End Sub

    Protected Overrides Sub SetState_BackColor()
        _BasevalueRequired = True
        MyBase.SetState_BackColor()
        _BasevalueRequired = False
    End Sub


    Protected Overrides Sub SetState_TextFormat_xxxxxxx()
        If _IgnoreFormatting Then Exit Sub
        ' The committed value is snapped to InputFormat before the base formats text from the
        ' pending value.
        _value = CDbl(_value.ToString(InputFormat))
        _BasevalueRequired = True
        MyBase.SetState_TextFormat_xxxxxxx()
        _BasevalueRequired = False
    End Sub


    Protected Overridable Sub SetState_TextFont()
        Dim style As System.Drawing.FontStyle
        If AcceptRequired Then
            style = Drawing.FontStyle.Bold
        Else
            style = Drawing.FontStyle.Regular
        End If
        ' A new Font is built only when the style actually changes.
        If style <> Font.Style Then Font = New Font(Font, style)
    End Sub


    Protected Friend Overridable Sub SetState_Focus()
        If InvokeRequired Then
            ' Re-enters on the UI thread, since Focus must run on the control's own thread.
            Invoke(New ThreadStart(AddressOf SetState_Focus))
        Else
            If FocusControl Is Nothing Then Exit Sub
            FocusControl.Focus()
        End If
    End Sub


    Public Overrides Sub SetIntFormat(ByVal value As String)
        ' Pending input is discarded before the format changes, so it is never reinterpreted under
        ' the new format.
        If AcceptRequired Then Cancel()
        MyBase.SetIntFormat(value)
    End Sub

    Public Overrides Sub SetDblFormat(value As String)
        If AcceptRequired Then Cancel()
        MyBase.SetDblFormat(value)
    End Sub


    Public Overloads Sub SetAcceptButton(ByVal value As TextBoxInputAcceptButton)
        ' The old button is unlinked first. _AcceptButton is assigned before calling back, so the
        ' button's SetTextBoxInput sees AcceptButton Is Me and does not recurse.
        If _AcceptButton IsNot Nothing AndAlso _AcceptButton IsNot value Then _AcceptButton.SetTextBoxInput(Nothing)
        _AcceptButton = value
        If value Is Nothing Then Exit Sub
        _AcceptButton.SetTextBoxInput(Me)
    End Sub

    
    Public Overloads Sub SetCancelButton(ByVal value As TextBoxInputCancelButton)
        If _CancelButton IsNot Nothing AndAlso _CancelButton IsNot value Then _CancelButton.SetTextBoxInput(Nothing)
        _CancelButton = value
        If value Is Nothing Then Exit Sub
        _CancelButton.SetTextBoxInput(Me)
    End Sub

    
    Public Overloads Sub SetFocusControl(ByVal value As Control)
        ' Any Control can be the focus target, but only a TextBoxInputFocusButton is back-linked
        ' or unlinked.
        If TypeOf _FocusControl Is TextBoxInputFocusButton Then
            If _FocusControl IsNot Nothing AndAlso _FocusControl IsNot value Then
                DirectCast(_FocusControl, TextBoxInputFocusButton).SetTextBoxInput(Nothing)
            End If
        End If
        _FocusControl = value
        If value Is Nothing Then Exit Sub
        If TypeOf value Is TextBoxInputFocusButton Then DirectCast(value, TextBoxInputFocusButton).SetTextBoxInput(Me)
    End Sub

    Public Overridable Overloads Function HandleArgumentOutOfRangeException(ByVal sender As Object, ByVal ex As Exception) As Boolean
        Return HandleException(sender, ex)
    End Function

    ''' <summary>
    ''' Focuses the box, drops the pending input back to the committed value, reports the error and
    ''' always returns True.
    ''' </summary>
    Public Overrides Function HandleException(ByVal sender As Object, ByVal ex As Exception) As Boolean
        Me.Focus()
        SetBackgroundValue(value)
        Basics.HandleException(Me, ex)
        Return True
    End Function


#Region "Events/Delegates"
    Public Event _EAccepting(ByVal sender As Object, ByVal e As TextBoxInputAcceptingEventArgs)
    Public Event _EvalueChanged(ByVal sender As Object, ByVal e As TextBoxInputChangedEventArgs)


    Protected Overridable Overloads Sub OnAccepting(ByVal e As TextBoxInputAcceptingEventArgs)
        RaiseEvent _EAccepting(Me, e)
    End Sub

    Protected Overridable Overloads Sub OnValueChanged(ByVal e As TextBoxInputChangedEventArgs)
        RaiseEvent _EvalueChanged(Me, e)
    End Sub

#End Region
    Public ReadOnly Property BackgroundValue() As Double
        Get
            Return MyBase.value
        End Get
    End Property

    Public Overridable ReadOnly Property AcceptRequired() As Boolean
        Get
            Return BackgroundValue <> _value
        End Get
    End Property

    Public Overrides ReadOnly Property value As Double
        Get
            If _BasevalueRequired Then Return BackgroundValue
            Return _value
        End Get
    End Property

    Public Overridable ReadOnly Property ValueOutOfRange() As Boolean
        Get
            If Range.Contains(Me.value) Then Return False
            Return True
        End Get
    End Property

    Public ReadOnly Property AcceptButton() As TextBoxInputAcceptButton
        Get
            Return _AcceptButton
        End Get
    End Property

    Public ReadOnly Property CancelButton() As TextBoxInputCancelButton
        Get
            Return _CancelButton
        End Get
    End Property

    Public ReadOnly Property FocusControl() As Control
        Get
            Return _FocusControl
        End Get
    End Property

    Public Overrides Function ToString() As String
        If AcceptRequired Then
            ' For example, pending 3.5 in a Dbl box with range 0 to 10 gives "<Try=3.5F>, Min=0,
            ' Max=10".
            Return String.Format("<Try={0}{3}>, Min={1}, Max={2}", BackgroundValue, _
                                Range.Min, Range.Max, IIf(InputType = TextBoxInputType.Dbl, "F", "n"))
        End If
        Return MyBase.ToString
    End Function
End Class
#End If

<System.Drawing.ToolboxBitmap("C:\DALDATOR\FrameWork\Core\Control\Resources\InputField16x16.png")> _
<System.ComponentModel.TypeConverter(GetType(ExpandableObjectConverter))> _
<System.Diagnostics.DebuggerDisplay("{ToString}")> _
Public Class TextBoxF
    Inherits TextBoxNum


    Public Sub New()
        MyBase.New(TextBoxInputType.Dbl)

    End Sub
End Class
End Namespace
