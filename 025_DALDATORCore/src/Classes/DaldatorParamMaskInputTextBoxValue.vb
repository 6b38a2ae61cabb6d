' Edits a parameter holding one number in the control's own input field. ParamMaskCommon holds the
' parameter and calls SetState to load the range, value and enabled state, and AcceptNewValue to
' write the accepted value back. SetState also detaches and reattaches the handler that vetoes
' out-of-range values with a message, and it sets _bIgnoreEvent so the handlers stay silent while
' the field is loaded.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Classes

Imports DALDATOR.Core.EventArgs

Namespace Classes
    ''' <summary>
    ''' This Control contains a input text box to set a param (single value) with a specified Digit value.
    ''' Implements the Interface IParamMaskControl.
    ''' </summary>
    ''' <remarks></remarks>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1812")> _
      <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811")> _
     <DebuggerDisplay("{ToString}")> _
   Public Class DaldatorParamMaskInputTextBoxValue

        ''' <summary>
        ''' True only during SetState; the handlers below return at once while it is set.
        ''' </summary>
        Friend _bIgnoreEvent As Boolean
        Private _common As ParamMaskCommon

        Public Sub New()
            MyBase.New()
            InitializeComponent()
            SetParam(Nothing)
        End Sub

        ''' <summary>
        ''' A digits value of 0 gives integer input and any other value float input; the same count
        ''' sets the digits shown.
        ''' </summary>
        Public Sub New(ByVal param As DALDATOR.Core.INTERFACEs.IPARAM, ByVal digits As Integer)
            MyBase.New()
            InitializeComponent()
            SetParam(param)

            Select Case digits

                Case 0
                    MyBase.SetInputMode(DALDATOR.Core.Enums.TextBoxInputMode.Integer)
                Case Else
                    MyBase.SetInputMode(DALDATOR.Core.Enums.TextBoxInputMode.Float)
            End Select

            MyBase.SetDigits(digits)
            MyBase.SetShowToolTip(True)
        End Sub

        'Class is handled here as control, but as common in ParamMaskCommon
        'Setting the param: All is handled there
        Private Sub SetParam(ByVal param As DALDATOR.Core.INTERFACEs.IPARAM)
            ' SetState refreshes the field and AcceptNewValue is the accept callback; no selection
            ' handler is passed.
            Me._common = New ParamMaskCommon(param, Me, New ErrorProvider(), AddressOf Me.SetState, AddressOf AcceptNewValue, Nothing)
        End Sub

        'change backcolor of the edit field when a keystroke would produce an invalid value
        Private Sub InputTextBox_max__TempValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            If _bIgnoreEvent Then
                Return
            End If

            setStateBackColor(sender, CType(sender, InputTextBox).TempValueOutOfRange)
        End Sub

        Private Sub InputTextBox_max__ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            If _bIgnoreEvent Then
                Return
            End If

            setStateBackColor(sender, CType(sender, InputTextBox).ValueOutOfRange)
        End Sub

        'If changed and Enter is pressed, or Focus is lost, then check the validity of the value.
        'then Accept; (For description see Class InputTextBox)
        Private Sub TextBoxInput_max__EAccepting(ByVal sender As Object, ByVal e As InputTextBoxAcceptingEventArgs)

            If _bIgnoreEvent Then
                Return
            End If

            ' A new value outside the range shows a message and sets e.Cancel, so the field does
            ' not take the value.
            If e.NewValueOutOfRange Then
                MsgBox("Value out of range", MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical)
                e.Cancel = True
            End If
        End Sub


        ''' <summary>
        ''' Writes only when Accept returns True; otherwise the parameter keeps its current value.
        ''' </summary>
        Public Sub AcceptNewValue()
            If Me.Accept() Then
                Me._common.ParamValueWithMsgBoxOnErr = Me.Value
            End If
        End Sub

        'States the backgroundcolor of a Keystroke (e.g. counting up would produce an invalid value, then background color is coloured in 'invalid')
        Private Sub setStateBackColor(ByVal sender As Object, ByVal valueOutOfRange As Boolean)
            Dim inputTextBox As InputTextBox = CType(sender, InputTextBox)

            ' Pink for an out-of-range value, green-yellow for an in-range value still waiting for
            ' Accept, white otherwise.
            If valueOutOfRange Then
                inputTextBox.BackColor = System.Drawing.Color.LightPink
            ElseIf inputTextBox.AcceptRequired Then
                inputTextBox.BackColor = System.Drawing.Color.GreenYellow
            Else
                inputTextBox.BackColor = System.Drawing.Color.White
            End If

            inputTextBox = Nothing
        End Sub

        ''' <summary>
        ''' The current value is read from the parameter's display text and converted to Single, so
        ''' a display text that does not convert makes CType throw; the Finally block still clears
        ''' _bIgnoreEvent and reattaches the Accepting handler.
        ''' </summary>
        Public Overridable Sub SetState(ByVal param As DALDATOR.Core.INTERFACEs.IPARAM)
            Try
                Me._bIgnoreEvent = True
                ' Removed here and added back in Finally, so loading the value cannot raise the
                ' range message and repeated calls do not add the handler more than once.
                RemoveHandler _Accepting, AddressOf TextBoxInput_max__EAccepting

                If Me.Param IsNot Nothing Then

                    SetRange(Me._common._param.ParamRangeF)
                    SetValue(CType(Me._common._param.ParamValueToDisplayText, Single))

                    ' A range with zero Diff disables the field; otherwise the mask's enabled flag
                    ' and the parameter's read-only flag decide.
                    If Me._common._param.ParamRangeF.Diff = 0 Then
                        Me.Enabled = False
                    Else
                        Me.Enabled = Me._common._param.ParamMaskEnabled AndAlso Me._common._param.ParamValueIsReadOnly = False
                    End If
                End If
            Finally
                Me._bIgnoreEvent = False
                AddHandler _Accepting, AddressOf TextBoxInput_max__EAccepting
            End Try
        End Sub

        Public Property Common() As ParamMaskCommon
            Get
                Return Me._common
            End Get
            Set(ByVal value As ParamMaskCommon)
                If Me._common Is value Then
                    Return
                End If
                If value Is Nothing Then
                    Throw New ArgumentNullException()
                End If
                Me._common = value
                ' Assigns the new common part's Param back to itself, so the parameter passes
                ' through the new ParamMaskCommon's setter.
                Me.Param = Me.Param
            End Set
        End Property

        ''' <summary>
        ''' Reads and writes go only through the common part; setting a parameter before one exists
        ''' throws.
        ''' </summary>
        Public Shadows Property Param() As DALDATOR.Core.INTERFACEs.IPARAM
            Get
                If Me._common Is Nothing Then
                    Return Nothing
                End If
                Return Me._common.Param
            End Get
            Set(ByVal value As DALDATOR.Core.INTERFACEs.IPARAM)
                If Me._common Is Nothing Then
                    Throw New ExNullParamException("DaldatorParamMaskLabel._common")
                End If
                Me._common.Param = value
            End Set
        End Property

    End Class
End Namespace
