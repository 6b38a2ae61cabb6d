' Edits a parameter whose value is a range, using two numeric boxes for the lower and upper bound.
' ParamMaskCommon holds the parameter and calls SetState to load both boxes and AcceptNewRange to
' write them back. AcceptNewRange accepts the lower box first, then the upper, and writes one
' RangeF built from both. Each box's value-change events recolour it, its Accepting event can veto
' an out-of-range value with a message, and its focus events are raised again as the control's
' own. While SetState loads the boxes, _bIgnoreEvent silences these handlers and the Accepting
' handler is detached.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.EventArgs

Namespace Classes
    ''' <summary>
    ''' This Control contains two input text boxes to set a param (two values range param, 'a' .. 'b') with a specified Digit count.
    ''' Implements the Interface IParamMaskControl.
    ''' </summary>
    ''' <remarks></remarks>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1812")> _
      <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811")> _
     <DebuggerDisplay("{ToString}")> _
   Public Class DaldatorParamMaskInputTextBoxRange

        ''' <summary>
        ''' Set only inside SetState; every event handler below returns at once while it is True.
        ''' </summary>
        Friend _bIgnoreEvent As Boolean
        Private _common As ParamMaskCommon

        Public Sub New()
            MyBase.New()
            InitializeComponent()
            SetParam(Nothing)
        End Sub

        ''' <summary>
        ''' A digits value of 0 puts both boxes into integer input and any other value into float
        ''' input; both boxes get the same digit count and tooltips, so they behave alike.
        ''' </summary>
        Public Sub New(ByVal param As DALDATOR.Core.INTERFACEs.IPARAM, ByVal digits As Integer)
            MyBase.New()
            InitializeComponent()
            SetParam(param)

            Select Case digits

                Case 0
                    Me.InputTextBox_min.SetInputMode(DALDATOR.Core.Enums.TextBoxInputMode.Integer)
                    Me.InputTextBox_max.SetInputMode(DALDATOR.Core.Enums.TextBoxInputMode.Integer)
                Case Else
                    Me.InputTextBox_min.SetInputMode(DALDATOR.Core.Enums.TextBoxInputMode.Float)
                    Me.InputTextBox_max.SetInputMode(DALDATOR.Core.Enums.TextBoxInputMode.Float)
            End Select

            Me.InputTextBox_min.SetDigits(digits)
            Me.InputTextBox_max.SetDigits(digits)
            Me.InputTextBox_min.SetShowToolTip(True)
            Me.InputTextBox_max.SetShowToolTip(True)
        End Sub

        'Class is handled here as control, but as common in ParamMaskCommon
        'Setting the param: All is handled there
        Private Sub SetParam(ByVal param As DALDATOR.Core.INTERFACEs.IPARAM)
            ' SetState is the refresh callback and AcceptNewRange the accept callback; no
            ' selection handler is passed.
            Me._common = New ParamMaskCommon(param, Me, New ErrorProvider(), AddressOf SetState, AddressOf AcceptNewRange, Nothing)
        End Sub

        ''' <summary>
        ''' Focus entering either box is raised as focus on this control, so listeners of the
        ''' control itself see it.
        ''' </summary>
        Private Sub TextBoxInput_max_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles InputTextBox_min.GotFocus, InputTextBox_max.GotFocus
            If _bIgnoreEvent Then
                Return
            End If

            Me.OnGotFocus(e)
        End Sub

        ''' <summary>
        ''' Likewise for focus leaving a box; moving between the two boxes raises both events on
        ''' this control.
        ''' </summary>
        Private Sub TextBoxInput_max_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles InputTextBox_min.LostFocus, InputTextBox_max.LostFocus
            If _bIgnoreEvent Then
                Return
            End If

            Me.OnLostFocus(e)
        End Sub

        'change backcolor of the edit field when a keystroke would produce an invalid value
        Private Sub InputTextBox_max__TempValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles InputTextBox_min._TempValueChanged, InputTextBox_max._TempValueChanged
            If _bIgnoreEvent Then
                Return
            End If

            setStateBackColor(sender, CType(sender, InputTextBox).TempValueOutOfRange)
        End Sub

        Private Sub InputTextBox_max__ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles InputTextBox_min._ValueChanged, InputTextBox_max._ValueChanged
            If _bIgnoreEvent Then
                Return
            End If

            ' After a value change the colour is judged on the stored value rather than on the
            ' text being typed.
            setStateBackColor(sender, CType(sender, InputTextBox).ValueOutOfRange)
        End Sub

        ''' <summary>
        ''' Vetoes a value outside the box's range: the message names the failing bound and e.Cancel
        ''' stops the box from taking the value.
        ''' </summary>
        Private Sub TextBoxInput_max__EAccepting(ByVal sender As Object, ByVal e As InputTextBoxAcceptingEventArgs) Handles InputTextBox_min._Accepting, InputTextBox_max._Accepting

            If _bIgnoreEvent Then
                Return
            End If

            If e.NewValueOutOfRange Then
                If sender Is InputTextBox_min Then
                    MsgBox("Min out of range", MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical)
                ElseIf sender Is InputTextBox_max Then
                    MsgBox("Max out of range", MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical)
                End If

                e.Cancel = True
            End If
        End Sub


        ''' <summary>
        ''' The upper box is only accepted once the lower box has accepted, so a failing lower bound
        ''' leaves the parameter untouched; if the upper box then fails, the lower box keeps its
        ''' accepted value but nothing is written. Accepted values 2 and 5 are written as RangeF(2,
        ''' 5). When the lower bound fails, a pending edit in the upper box is cancelled.
        ''' </summary>
        Public Sub AcceptNewRange()
            If Me.InputTextBox_min.Accept() Then
                If Me.InputTextBox_max.Accept() Then
                    Dim range As New DALDATOR.Core.Structures.RangeF(CDbl(Me.InputTextBox_min.Value), CDbl(Me.InputTextBox_max.Value))
                    Me._common.ParamValueWithMsgBoxOnErr = range
                End If
            ElseIf Me.InputTextBox_max.AcceptRequired Then
                Me.InputTextBox_max.Cancel()
            End If

        End Sub

        ''' <summary>
        ''' Pink marks an out-of-range value, green-yellow an in-range value still waiting for
        ''' Accept, and white a box with nothing pending.
        ''' </summary>
        Private Sub setStateBackColor(ByVal sender As Object, ByVal valueOutOfRange As Boolean)
            Dim inputTextBox As InputTextBox = CType(sender, InputTextBox)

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
        ''' Both boxes get the full parameter range as their limit, and their values come from
        ''' ParamValueToRangeF's Min and Max, narrowed to Single.
        ''' </summary>
        Public Overridable Sub SetState(ByVal param As DALDATOR.Core.INTERFACEs.IPARAM)
            Try
                Me._bIgnoreEvent = True
                ' Removed here and added back in Finally, so loading values cannot raise the range
                ' message, and the handler wired by the Handles clause stays attached once
                ' afterwards.
                RemoveHandler InputTextBox_max._Accepting, AddressOf TextBoxInput_max__EAccepting
                RemoveHandler InputTextBox_min._Accepting, AddressOf TextBoxInput_max__EAccepting


                If Me.Param IsNot Nothing Then
                    InputTextBox_min.SetRange(Me._common._param.ParamRangeF)
                    InputTextBox_max.SetRange(Me._common._param.ParamRangeF)
                    InputTextBox_min.SetValue(CType(Me._common._param.ParamValueToRangeF.Min, Single))
                    InputTextBox_max.SetValue(CType(Me._common._param.ParamValueToRangeF.Max, Single))
                    ' A range with zero Diff disables both boxes; otherwise both follow the mask's
                    ' enabled flag and the parameter's read-only flag.
                    If Me._common._param.ParamRangeF.Diff = 0 Then
                        InputTextBox_min.Enabled = False
                        InputTextBox_max.Enabled = False
                    Else
                        InputTextBox_min.Enabled = Me._common._param.ParamMaskEnabled AndAlso Me._common._param.ParamValueIsReadOnly = False
                        InputTextBox_max.Enabled = Me._common._param.ParamMaskEnabled AndAlso Me._common._param.ParamValueIsReadOnly = False
                    End If
                End If
            Finally
                Me._bIgnoreEvent = False
                AddHandler InputTextBox_max._Accepting, AddressOf TextBoxInput_max__EAccepting
                AddHandler InputTextBox_min._Accepting, AddressOf TextBoxInput_max__EAccepting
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
