' Two WinForms controls show one device parameter: an editable masked text box and a read-only
' label. Each builds a ParamMaskCommon in its constructor and hands it the control, a new
' ErrorProvider and its SetState callback; the text box also passes AcceptNewValue. The helper
' holds the parameter, and SetState redraws the control from it. SetState picks the text by
' checking in turn for no parameter, an unsupported one, one that still needs a load, and
' otherwise the formatted value.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.UserControls
Imports DALDATOR.Core.CLASSes

Namespace Classes
<System.Diagnostics.DebuggerDisplay("{ToString}")> _
Partial Public Class DaldatorParamMaskTextBox
    Inherits MarkTextBox

    ''' <summary>
    ''' Set while SetState writes Text or Enabled, so the change and accept handlers return early
    ''' and do not recolour or prompt on a programmatic update.
    ''' </summary>
    Friend _bIgnoreEvent As Boolean

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Creates the helper with no parameter, so Param reads Nothing until one is assigned.
        SetParam(Nothing)
    End Sub

    Public Sub New(ByVal param As IPARAM)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        SetParam(param)
    End Sub

    Private Sub SetParam(ByVal param As IPARAM)

        _common = New ParamMaskCommon(param, Me, New System.Windows.Forms.ErrorProvider, AddressOf SetState, AddressOf AcceptNewValue, Nothing)

    End Sub

    ''' <summary>
    ''' Recolours while the user types, using the range check on the pending value rather than the
    ''' committed one.
    ''' </summary>
    Private Sub InputTextBox_max__TempValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If (_bIgnoreEvent) Then Exit Sub
        setStateBackColor(sender, DirectCast(sender, InputTextBox).TempValueOutOfRange)
    End Sub

    Private Sub InputTextBox_max__ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If (_bIgnoreEvent) Then Exit Sub
        setStateBackColor(sender, DirectCast(sender, InputTextBox).ValueOutOfRange)
    End Sub

    ''' <summary>
    ''' Shows an error box and sets Cancel, so an out-of-range value is refused before it is
    ''' accepted.
    ''' </summary>
    Private Sub TextBoxInput_max__EAccepting(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.InputTextBoxAcceptingEventArgs)
        If (_bIgnoreEvent) Then Exit Sub
        If (e.NewValueOutOfRange) Then
            MsgBox("Value out of range", MsgBoxStyle.Critical)
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' The accept callback given to the helper in SetParam; it hands the raw text to the
    ''' ParamValueWithMsgBoxOnErr setter.
    ''' </summary>
    Public Sub AcceptNewValue()
        _common.ParamValueWithMsgBoxOnErr = Me.Text
    End Sub


    ''' <summary>
    ''' An out-of-range value turns the box pink whatever else holds; otherwise it is green-yellow
    ''' while AcceptRequired is true and white when it is not.
    ''' </summary>
    Private Sub setStateBackColor(ByVal sender As Object, ByVal valueOutOfRange As Boolean)
        Dim inputTextBox As InputTextBox = DirectCast(sender, InputTextBox)
        If (valueOutOfRange) Then
            inputTextBox.BackColor = Color.LightPink
        Else
            If inputTextBox.AcceptRequired Then
                inputTextBox.BackColor = Color.GreenYellow
            Else
                inputTextBox.BackColor = Color.White
            End If
        End If
        inputTextBox = Nothing
    End Sub

    ''' <summary>
    ''' The first matching check wins. For example, an unsupported parameter shows
    ''' "&lt;ParamText&gt; not supported" even if it also needs a load, and both disabled states
    ''' show "WAIT.." while the device's panel is loading. The Finally clears the flag even if a
    ''' getter throws.
    ''' </summary>
    Public Overridable Sub SetState(ByVal param As IPARAM)
        Try
            _bIgnoreEvent = True
            If (Me.Param Is Nothing) Then
                Me.Text = "<param=null>"
            ElseIf Me.Param.ParamSupported = False Then
                Me.Enabled = False
                Me.Text = IIf(Me.Param.Device.IsNotNull _
                    AndAlso Me.Param.Device.ParamPanel.IsNotNull _
                    AndAlso Me.Param.Device.ParamPanel.LoadRunning,
                    "WAIT..",
                    String.Format("{0} not supported", Me.Param.ParamText)
                )
            ElseIf Me.Param.LoadRequired Then
                Me.Enabled = False
                Me.Text = IIf(Me.Param.Device.IsNotNull _
                   AndAlso Me.Param.Device.ParamPanel.IsNotNull _
                   AndAlso Me.Param.Device.ParamPanel.LoadRunning,
                   "WAIT..",
                   String.Format("{0} not loaded", Me.Param.ParamText)
               )
            Else
                ' The box can be edited only when the mask is enabled and the value is not
                ' read-only.
                Me.Enabled = (Me.Param.ParamMaskEnabled AndAlso Not (Me.Param.ParamValueIsReadOnly))
                Me.Text = param.ParamValueToDisplayText
            End If
        Finally
            _bIgnoreEvent = False
        End Try
    End Sub

    Private _common As ParamMaskCommon
    Public Property Common() As ParamMaskCommon
        Get
            Return _common
        End Get
        Set(ByVal value As ParamMaskCommon)
            ' Assigning the same instance does nothing, and Nothing is rejected. The Param = Param
            ' line then pushes the new helper's own parameter back through the Param setter.
            If Object.ReferenceEquals(_common, value) Then Exit Property
            If (value Is Nothing) Then Throw New ArgumentNullException
            _common = value
            Param = Param
        End Set
    End Property

    Public Property Param() As IPARAM
        Get
            If (_common Is Nothing) Then Return Nothing

            Return _common.Param
        End Get
        Set(ByVal value As IPARAM)
            ' Param cannot be set before a helper exists.
            If (_common Is Nothing) Then Throw New ExNullParamException("DaldatorParamMaskLabel._common")
            _common.Param = value
        End Set
    End Property
End Class


''' <summary>
''' Read-only counterpart: no accept callback is passed to the helper, and SetState never disables
''' the label.
''' </summary>
<System.Diagnostics.DebuggerDisplay("{ToString}")> _
Public Class DaldatorParamMaskLabel
    Inherits Label ' Windows.Forms.Label

    Private components As System.ComponentModel.IContainer

    Public Sub New()

        SetParam(Nothing)

    End Sub

    Public Sub New(ByVal param As IPARAM)

        SetParam(param)
    End Sub

    Private Sub SetParam(ByVal param As IPARAM)
        ' The designer-free constructors build the helper here, so Common is never Nothing after
        ' construction.
        _common = New ParamMaskCommon(param, Me, New System.Windows.Forms.ErrorProvider, AddressOf SetState, Nothing, Nothing)
    End Sub


    Public Overridable Sub SetState(ByVal param As IPARAM)
        If (Me.Param Is Nothing) Then
            Me.Text = "<param=null>"
        ElseIf Me.Param.ParamSupported = False Then
            Me.Text = IIf(Me.Param.Device.IsNotNull _
                AndAlso Me.Param.Device.ParamPanel.IsNotNull _
                AndAlso Me.Param.Device.ParamPanel.LoadRunning,
                "WAIT..",
                String.Format("{0} not supported", Me.Param.ParamText)
                )
        ElseIf Me.Param.LoadRequired Then
            Me.Text = IIf(Me.Param.Device.IsNotNull _
               AndAlso Me.Param.Device.ParamPanel.IsNotNull _
               AndAlso Me.Param.Device.ParamPanel.LoadRunning,
               "WAIT..",
               String.Format("{0} not loaded", Me.Param.ParamText)
               )
        Else
            ' Empty display text shows "<empty>". Otherwise the unit follows after a space when
            ' present, so value "12.5" with unit "V" gives "12.5 V", and an empty unit gives just
            ' "12.5".
            Dim s As String = param.ParamValueToDisplayText
            If (String.IsNullOrEmpty(s)) Then
                Me.Text = "<empty>"
            ElseIf String.IsNullOrEmpty(Me.Param.ParamUnit) Then
                Me.Text = String.Format("{0}", s)
            Else
                Me.Text = String.Format("{0} {1}", s, Me.Param.ParamUnit)
            End If
        End If
    End Sub

    Private _common As ParamMaskCommon
    Public Property Common() As ParamMaskCommon
        Get
            Return _common
        End Get
        Set(ByVal value As ParamMaskCommon)
            If Object.ReferenceEquals(_common, value) Then Exit Property
            If (value Is Nothing) Then Throw New ArgumentNullException
            _common = value
            Param = Param
        End Set
    End Property

    Public Property Param() As IPARAM
        Get
            If (_common Is Nothing) Then Return Nothing

            Return _common.Param
        End Get
        Set(ByVal value As IPARAM)
            ' Same guard as the text box: setting Param without a helper throws rather than
            ' silently dropping the value.
            If (_common Is Nothing) Then Throw New ExNullParamException("DaldatorParamMaskLabel._common")
            _common.Param = value
        End Set
    End Property
End Class

End Namespace
