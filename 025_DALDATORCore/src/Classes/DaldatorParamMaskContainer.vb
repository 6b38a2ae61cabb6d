' Wraps one parameter-editing host control (a button, a label or another input control) in a
' panel. The panel shows the parameter's text, its min..max range with unit, an image and an
' accept button. The constructor lays the host out beside Label_paramText and takes the host's own
' ParamMaskCommon through its late-bound Common property. It mirrors that helper's parameter and
' device into WithEvents fields. Device load, upload and refresh events and parameter setting
' changes all lead to SetState, which marshals to the parameter's form thread when needed. Focus
' on the host shows the accept button and makes it the form's AcceptButton, and losing focus
' undoes both.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.EventArgs

Namespace Classes
<DebuggerDisplay("{ToString}")> _
Public Class DaldatorParamMaskContainer

    ''' <summary>
    ''' The common features of my Daldator ParamMaskElement User controls are implemented in the class ParamMaskCommon.
    ''' My Daldator ParamMaskElement User controls are:
    ''' - DaldatorParamMaskButton
    ''' - DaldatorParamMaskContainer
    ''' - DaldatorParamMaskInputTextBoxRange
    ''' - DaldatorParamMaskInputTextBoxValue
    ''' In all theses Constructors you have to submit a HostControl to which the control depends.
    ''' E.g. The control "DaldatorParamMaskInputTextBoxValue" depends on a "Label" control an on the "TextBox" control.
    ''' </summary>
    ''' <param name="hostControl"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal hostControl As Control)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()


        ' Add any initialization after the InitializeComponent() call.
        Me.HostControl = hostControl
        ' The host becomes a child of this control and is brought to the front so it draws above
        ' the designer-created children.
        Me.Controls.Add(Me.HostControl)
        Me.HostControl.BringToFront()


        ' Gap in pixels after the text label. For a label whose Right is 120, a button host is
        ' placed at x=124 and any other host at x=125.
        Const PaddingX As Byte = 4
        ' A button host gets a fixed 146x23 size and lines up with the top of the text label.
        If TypeOf (hostControl) Is Button Then
            Me.HostControl.Location = New Point(Label_paramText.Right() + PaddingX, Label_paramText.Location.Y)
            Me.HostControl.Size = New Size(146, 23)
        Else
            If TypeOf (hostControl) Is Label Then
                ' A label host is widened to a fixed 220 pixels at this control's height and uses
                ' the text label's alignment. It clips long text with an ellipsis, stretches with
                ' all four anchors and is sent behind the other children.
                CType(hostControl, Label).AutoSize = False
                CType(hostControl, Label).AutoEllipsis = True
                CType(hostControl, Label).Size = New Size(220, Me.Height)
                CType(hostControl, Label).TextAlign = Label_paramText.TextAlign
                CType(hostControl, Label).Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top Or AnchorStyles.Bottom
                CType(hostControl, Label).SendToBack()
            Else
                ' Any other host gets a fixed 144x21 size.
                Me.HostControl.Size = New Size(144, 21)
            End If
            Me.HostControl.Location = New Point(Label_paramText.Right() + PaddingX + 1, Label_paramText.Location.Y())
        End If

        Try
            ' Late-bound: the host control must expose a Common property of type ParamMaskCommon.
            ' A failure here is thrown as an ArgumentException that carries its cause.
            Me._common = CType(CObj(Me.HostControl).Common, ParamMaskCommon)
            ' The accept handler is supplied only when the host's helper has no upload delegate,
            ' so a host that wired its own keeps it. DaldatorParamMaskButton does this with its
            ' click handler.
            If Me._common._control_ElementUploadEvent Is Nothing Then
                Me._common._control_ElementUploadEvent = New ParamMaskCommon.ElementUploadEvent(AddressOf Button_accept_Click)
            End If
        Catch ex As Exception
            Throw New ArgumentException("The host control has no usable Common property.", "hostControl", ex)
        End Try
        ' _param and _device are WithEvents fields, so these assignments subscribe the handlers
        ' below. Me.Param reads through _common, so the helper must already be fetched and must
        ' hold a parameter before .Device is read.
        Me._param = Me._common._param
        Me._device = Me.Param.Device


        ' The accept button starts hidden, and only the host's GotFocus handler shows it.
        Me.Button_accept.Visible = False
        Me.Label_paramImage.Text = Nothing
        SetState()
    End Sub


#Region "device"
    Private Sub _device_ParamLoaded(ByVal sender As Object, ByVal e As ParamLoadEventArgs) Handles _device.ParamLoaded
        handle__device_EVENT(e)
    End Sub 'Handles_devicePARAM_EVENTs
    Private Sub _device_ParamMaskRefreshRequired(ByVal sender As Object, ByVal e As EventArgs.ParamEventArgs) Handles _device.ParamMaskRefreshRequired
        handle__device_EVENT(e)
    End Sub 'Handles_devicePARAM_EVENTs
    Private Sub _device_ParamUploaded(ByVal sender As Object, ByVal e As ParamLoadEventArgs) Handles _device.ParamUploaded
        handle__device_EVENT(e)
    End Sub 'Handles_devicePARAM_EVENTs
    ''' <summary>
    ''' Device events cover all of the device's parameters and sensors. Only an event for this exact
    ''' parameter instance whose Sensornumber equals the selected sensor triggers a refresh. With
    ''' SelectedSensornumber 2, an event carrying Sensornumber 1 is ignored.
    ''' </summary>
    Private Sub handle__device_EVENT(ByVal e As EventArgs.ParamEventArgs)
        If e.Param IsNot Me.Param Then
            Exit Sub
        End If
        If e.Param.Sensornumber <> Me.Param.SelectedSensornumber Then
            Exit Sub
        End If

        'handle only one special, the current, sensor

        SetState()
    End Sub 'Handles_devicePARAM_EVENTs

#End Region

#Region "_param"
    Private Sub _param_ParamSettingChanged(ByVal sender As Object, ByVal e As ParamSettingChangedEventArgs) Handles _param.ParamSettingChanged
        ' Display name, validator and visibility changes only redraw, while an image change first
        ' copies ParamImage into the image label. Other setting names are ignored.
        Select Case e.SettingName
            Case ParamSettingName.DisplayName, ParamSettingName.Validator
                SetState()
            Case ParamSettingName.VisibilityChanged
                SetState()
            Case ParamSettingName.Image
                Me.Label_paramImage.Image = Me._param.ParamImage
                SetState()
        End Select
    End Sub 'Handles_param.ParamSettingChanged
#End Region

#Region "Label_paramText"
    Private Sub Label_paramText_TextAlignChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label_paramText.TextAlignChanged

    End Sub
#End Region

#Region "set state Label_paramText and Label_paramRange"
#Region "setState"
    Public Overridable Sub SetState()
        ' When called off the form's thread, SetState re-invokes itself synchronously on that
        ' thread and returns, so the label updates below run on the UI thread.
        If Me.Param IsNot Nothing _
            AndAlso Me.Param.InvokableForm IsNot Nothing _
            AndAlso Me.Param.InvokableForm.InvokeRequired = True _
            Then
            Me.Param.InvokableForm.Invoke((New System.Threading.ThreadStart(AddressOf SetState)))
            Exit Sub
        End If
        If Me._common.Param Is Nothing Then
            Me.Label_paramText.Text = "Param is null"
            Me.Label_paramRange.Text = ""
            Exit Sub
        End If
        Me.Label_paramText.Text = String.Format("{0}", Me._common._param.ParamText)
        Dim MinText As String
        Dim MaxText As String
        ' A range with zero width has nothing to show, so the range label is cleared and hidden.
        ' Label_paramText has already been updated by this point.
        If Me._common._param.ParamRangeF.Diff = 0.0 Then
            Me.Label_paramRange.Text = ""
            Me.Label_paramRange.Visible = False
            Exit Sub
        Else
            MinText = Me._common._param.GetValueDisplayText(Me._common._param.ParamRangeF.Min)
            MaxText = Me._common._param.GetValueDisplayText(Me._common._param.ParamRangeF.Max)
            ' The range is shown only when both end texts parse as numbers. With Min 0, Max 100
            ' and unit "mm" it reads "0mm..100mm"; otherwise the label stays visible but empty.
            If Me.isNummericRangePart(MinText) AndAlso Me.isNummericRangePart(MaxText) Then
                Me.Label_paramRange.Text = String.Format("{0}{2}..{1}{2}", MinText, MaxText, Me._common._param.ParamUnit)
            Else
                Me.Label_paramRange.Text = ""
            End If
            Me.Label_paramRange.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' True when the text parses as Integer, Single or Double under the current culture; the parsed
    ''' number itself is discarded.
    ''' </summary>
    Private Function isNummericRangePart(ByVal s As String) As Boolean
        Try
            If Integer.TryParse(s, 0) _
                OrElse Single.TryParse(s, 0.0) _
                OrElse Double.TryParse(s, 0.0) Then
                Return True
            End If
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region

    Private Sub Button_accept_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_accept.MouseDown
        ' Mouse down runs the same accept logic as Click, with this button as sender and empty
        ' event args.
        Me.Button_accept_Click(Me.Button_accept, System.EventArgs.Empty)
    End Sub

    Private Sub Button_accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_accept.Click
        Try
            ' Sensornumber is set to the selected sensor before Accept, so the helper accepts for
            ' the sensor currently chosen. Any exception from either step is rethrown as
            ' NotSupportedException.
            Me.Param.Sensornumber = Me.Param.SelectedSensornumber
            Me._common.Accept()
        Catch ex As Exception
            Throw New NotSupportedException("Belrilor Message: given control does not support Accept function")
        End Try
    End Sub

    Private Sub ChildControl_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles HostControl.GotFocus
        ' Button_accept_visible gates both focus handlers. If it is False, focus changes leave the
        ' button and the form's AcceptButton untouched.
        If Me.Button_accept_visible = False Then
            Exit Sub
        End If
        Me.Param.Sensornumber = Me.Param.SelectedSensornumber
        If Me.Param Is Nothing Then
            Exit Sub
        End If
        ' Unsupported parameters and parameters that still need a load keep the accept button
        ' hidden.
        If Me.Param.ParamSupported = False Then
            Exit Sub
        ElseIf Me.Param.LoadRequired = True Then
            Exit Sub
        Else
            Me.Button_accept.Visible = True
            ' As the form's AcceptButton, pressing Enter triggers accept while the host has focus;
            ' LostFocus clears it again.
            If TypeOf Me.TopLevelControl Is Form Then
                CType(Me.TopLevelControl, Form).AcceptButton = Me.Button_accept
            End If
        End If
    End Sub

    Private Sub ChildControl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles HostControl.LostFocus
        If Me.Button_accept_visible = False Then
            Exit Sub
        End If
        Me.Button_accept.Visible = False
        If TypeOf Me.TopLevelControl Is Form Then
            CType(Me.TopLevelControl, Form).AcceptButton = Nothing
        End If
    End Sub

#End Region

#Region "properties"
    ''' <summary>
    ''' The common features of my Daldator ParamMaskElement User controls are implemented in the 
    ''' "ParamMaskCommon Class" like:
    ''' - Reading/Uploading Param of Devices 
    ''' - Reacting on upcoming Param Events 
    ''' - Reading/Writing Param Values from/to the embedded Control
    ''' - etc...
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Common() As ParamMaskCommon
        Get
            Return Me._common
        End Get
        Set(ByVal value As ParamMaskCommon)
            If Me._common Is value Then Exit Property
            If value Is Nothing Then Throw New ArgumentNullException
            ' Replacing the helper also rebinds _param and _device, so the WithEvents handlers
            ' follow the new helper's parameter. The new helper must therefore hold a parameter.
            Me._common = value
            Me._param = Me._common.Param
            Me._device = Me._param.Device
        End Set
    End Property

    ''' <summary>
    ''' bearbeiteter Param
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Param() As DALDATOR.Core.INTERFACEs.IPARAM
        Get
            Return Me._common.Param
        End Get
        Set(ByVal value As DALDATOR.Core.INTERFACEs.IPARAM)
            ' Assigning the same instance does nothing. Nothing is rejected because the device is
            ' read from the new value.
            If Me.Param Is value Then Exit Property
            If value Is Nothing Then Throw New ArgumentNullException
            Me._common.Param = value
            ' Keeping _param and _device in step moves the WithEvents subscriptions to the new param.
            Me._param = value
            Me._device = value.Device
        End Set
    End Property
#End Region

#Region "properties"
    ''' <summary>
    ''' flag. Is visible
    ''' mask is enabled
    ''' param maks is supported
    ''' input text box value is enabled
    ''' Param.LoadRequired = true
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend ReadOnly Property Button_accept_visible() As Boolean
        Get
            ' True only when a parameter and helper exist, the value is writable, the mask is
            ' enabled and the helper's _control_accept is set.
            If Me._param Is Nothing Then Return False
            If Me._common Is Nothing Then Return False
            If Me._param.ParamValueIsReadOnly = True Then Return False
            If Me._param.ParamMaskEnabled = False Then Return False
            If Me._common._control_accept Is Nothing Then Return False
            Return True
        End Get
    End Property
    Public ReadOnly Property HostControlIsComboBox() As Boolean
        <DebuggerNonUserCode()> Get
            Return TypeOf (Me.HostControl) Is ComboBox
        End Get
    End Property
    ''' <summary>
    ''' Each HostControlTo property returns the host as that type, or Nothing when the host is
    ''' another type. Callers can therefore test the result instead of handling a cast failure.
    ''' </summary>
    Public ReadOnly Property HostControlToComboBox() As ComboBox
        Get
            If Me.HostControlIsComboBox Then
                Return DirectCast(Me.HostControl, ComboBox)
            End If
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property HostControlIsButton() As Boolean
        <DebuggerNonUserCode()> Get
            Return TypeOf (Me.HostControl) Is Button
        End Get
    End Property
    Public ReadOnly Property HostControlToButton() As Button
        Get
            If Me.HostControlIsButton Then
                Return Me.HostControl
            End If
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property HostControlIsMarkTextBox() As Boolean
        <DebuggerNonUserCode()> Get
            Return TypeOf (Me.HostControl) Is MarkTextBox
        End Get
    End Property
    Public ReadOnly Property HostControlToMarkTextBox() As MarkTextBox
        Get
            If Me.HostControlIsMarkTextBox Then
                Return DirectCast(Me.HostControl, MarkTextBox)
            End If
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property HostControlIsLabel() As Boolean
        <DebuggerNonUserCode()> Get
            Return TypeOf (Me.HostControl) Is Label
        End Get
    End Property
    Public ReadOnly Property HostControlToLabel() As Label
        Get
            If Me.HostControlIsLabel Then
                Return Me.HostControl
            End If
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property HostControlIsInputTextBoxRange() As Boolean
        <DebuggerNonUserCode()> Get
            Return TypeOf (Me.HostControl) Is DaldatorParamMaskInputTextBoxRange
        End Get
    End Property
    Public ReadOnly Property HostControlToInputTextBoxRange() As DaldatorParamMaskInputTextBoxRange
        Get
            If Me.HostControlIsInputTextBoxRange Then
                Return Me.HostControl
            End If
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property HostControlIsInputTextBoxValue() As Boolean
        <DebuggerNonUserCode()> Get
            Return TypeOf (Me.HostControl) Is DaldatorParamMaskInputTextBoxValue
        End Get
    End Property
    Public ReadOnly Property HostControlToInputTextBoxValue() As DaldatorParamMaskInputTextBoxValue
        Get
            If Me.HostControlIsInputTextBoxValue Then
                Return Me.HostControl
            End If
            Return Nothing
        End Get
    End Property
#End Region

End Class
End Namespace
