' Shows one device parameter as a numeric spin box, with all binding state held by the
' DeviceParameterPresentationComboBox stored in _presentation. The presentation raises events as
' it prepares and delivers parameter data. The handlers here move onto the UI thread, strip the
' unit from the text, minimum and maximum, and set range, step and decimal places from them. User
' changes, either a Value change outside presenting or the Enter key, go back through Accept on
' the presentation. Every constructor assigns Presentation before calling ctr, and most other
' presentation events are raised again with this control as sender.
Imports System.ComponentModel

Imports DALDATOR.Devices
Imports DALDATOR.Devices.Forms.Interfaces
Imports DALDATOR.API
Imports DALDATOR.Devices.Forms.Settings

Namespace DALDATOR.Devices.Forms

''' <summary>
''' The toolbox shows the standard NumericUpDown bitmap for this control.
''' </summary>
<Global.System.Drawing.ToolboxBitmap(GetType(NumericUpDown))> _
Public Class DeviceParameterNumericUpDown
  Inherits NumericUpDown
  Implements IDeviceDesignModeProperty
  Implements IDevicePresentationTool
  Implements IDevicePresentationToolSettings(Of DevicePresentationSettings)
  Implements IDeviceParameterPresentationTool

#Region "Constructor"

  ''' <summary>
  ''' Creates a presentation that knows only this control, with no source object or parameter name
  ''' passed in.
  ''' </summary>
  Public Sub New()
    MyBase.New()
    Me.Presentation = New DeviceParameterPresentationComboBox(Me)
    ctr()
  End Sub

  ''' <summary>
  ''' Binds the new presentation to the parameter named presentedparameter on py.
  ''' </summary>
  Public Sub New(ByVal py As Py, ByVal presentedparameter As String)
    MyBase.New()
    Me.Presentation = New DeviceParameterPresentationComboBox(Me, py, presentedparameter)
    ctr()
  End Sub

  ''' <summary>
  ''' Delegates to the Py overload, using the header's SourceObject and ShortName.
  ''' </summary>
  Public Sub New(ByVal padata As ParameterHeader)
    Me.New(padata.SourceObject, padata.ShortName)
  End Sub

#End Region 'Constructor

#Region "Methods"

  ''' <summary>
  ''' Empty hook run at the end of each constructor, after Presentation is set, so an override can
  ''' already use it.
  ''' </summary>
  Protected Overridable Sub ctr()
  End Sub

#End Region 'Methods

#Region "Properties"

  '--------------------------------------------------------------------------------
  Protected Overridable ReadOnly Property ToControl() As Control
    Get
      Return Me
    End Get
  End Property

  ''' <summary>
  ''' The design-mode answer comes from the presentation, which receives the control's own
  ''' DesignMode flag.
  ''' </summary>
  Private ReadOnly Property IDeviceDesignModeProperty_DesignMode() As Boolean Implements IDeviceDesignModeProperty.DesignMode
    Get
      Return Me.Presentation.DesignMode(Me.DesignMode)
    End Get
  End Property
#End Region 'Properties

#Region "Presentation"

  ''' <summary>
  ''' Invoke runs this same handler again on the UI thread with the same arguments, and the calling
  ''' thread then returns. WaitCallback only serves as a delegate type for that call.
  ''' </summary>
  Private Sub _presentation_PresentingParameterDataPreparing(ByVal e As EventArgs) Handles _presentation.PresentingParameterDataPreparing
    If Me.InvokeRequired Then
      Me.Invoke(New System.Threading.WaitCallback(AddressOf _presentation_PresentingParameterDataPreparing), e)
      Exit Sub
    End If
    ' Visibility during preparation comes from a shared flag on
    ' DeviceParameterPresentationComboBox, not from the parameter itself.
    Me.Visible = DeviceParameterPresentationComboBox.BlockVisibleFalse.IsVisibleTrue
  End Sub

  ''' <summary>
  ''' Presents the parameter's value and range, or hides the control when they cannot be shown as
  ''' numbers. It uses the same UI-thread re-entry as the preparing handler.
  ''' </summary>
  Private Sub _presentation_PresentingDataComboBox(ByVal e As PresentingDataEventArgs) Handles _presentation.PresentingDataComboBox
    If Me.InvokeRequired Then
      Me.Invoke(New System.Threading.WaitCallback(AddressOf _presentation_PresentingDataComboBox), e)
      Exit Sub
    End If

    Dim text As String
    Dim min As String
    Dim max As String

    ' The unit is removed from each string so that IsNumeric and Single.TryParse can read it. With
    ' an empty unit the Replace is skipped, since String.Replace throws on an empty search string.
    text = e.ParameterData.Text
    If Not e.ParameterData.Unit = "" Then text = text.Replace(e.ParameterData.Unit, "")
    min = e.ParameterData.Minimum
    If Not e.ParameterData.Unit = "" Then min = min.Replace(e.ParameterData.Unit, "")
    max = e.ParameterData.Maximum
    If Not e.ParameterData.Unit = "" Then max = max.Replace(e.ParameterData.Unit, "")

    Dim ti As Boolean = IsNumeric(text)
    Dim mi As Boolean = IsNumeric(min)
    Dim ai As Boolean = IsNumeric(max)

    ' If any of the three strings is not numeric, or the parameter is unsupported, the control is
    ' hidden and its value is left alone.
    If e.ParameterSupported AndAlso ti AndAlso mi AndAlso ai Then
      ' While this flag is set, ValueChanged does not call Accept, so the assignments below are
      ' not sent back to the device.
      _presenting = True
      ' The range is first widened to the Int32 limits so that the assignments below are not
      ' rejected by a range left from earlier data. NumericUpDown throws when Value falls outside
      ' Minimum..Maximum.
      Me.Maximum = Int32.MaxValue
      Me.Minimum = Int32.MinValue
      Me.Value = Me.Minimum
      Dim t As Single
      Single.TryParse(text, t)
      Me.Increment = e.ParameterData.Factor
      ' Only step sizes of exactly 1, 0.1 or 0.01 are presented. Any other factor hides the control
      ' and leaves the method here, with the range still widened and Increment already set.
      Select Case e.ParameterData.Factor
        ' The comparisons are exact Single equality, so a factor that is only close to 0.1 falls
        ' to Case Else.
        Case 1.0F
          Me.DecimalPlaces = 0
        Case 0.1F
          Me.DecimalPlaces = 1
        Case 0.01F
          Me.DecimalPlaces = 2
        Case Else
          ' _presenting is cleared before the early exit so that later user edits still reach
          ' Accept.
          _presenting = False
          Me.Visible = False
          Exit Sub
      End Select

      Try
        ' The ti, mi and ai checks below always pass here, because the outer If already required
        ' all three.
        If Not e.ParameterData.ReadOnly Then
          If ti Then
            If mi Then
              If ai Then
                Dim m As Single
                Single.TryParse(min, m)
                Dim a As Single
                Single.TryParse(max, a)
                ' Example: Minimum 0, Maximum 100, text 42. Maximum becomes 100, Value moves to
                ' 100, Minimum becomes 0, then Value becomes 42. With text 150 the last assignment
                ' throws, the exception goes to HandleException, and Value stays at 100 with
                ' Enabled and Visible left as they were.
                Me.Maximum = a
                Me.Value = Me.Maximum
                Me.Minimum = m
                Me.Value = t
                Me.Enabled = True
                Me.Visible = True
              End If
            End If
          End If
        Else
          ' For a read-only parameter, the range collapses to the single value t and the control
          ' is disabled. Value is set first, while the range is still wide.
          If ti Then
            Me.Value = t
            Me.Maximum = t
            Me.Minimum = t
            Me.Enabled = False
            Me.Visible = True
          End If
        End If
      Catch ex As Exception
        ' Errors are reported through the presentation, and _presenting is cleared after the Try
        ' block either way.
        Presentation.HandleException(ex)
      End Try
      _presenting = False
    Else
      Me.Visible = False
    End If

  End Sub

  ''' <summary>
  ''' Enter sends the current value even when it has not changed. CStr formats the Decimal with the
  ''' current culture.
  ''' </summary>
  Private Sub Me_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
    If e.KeyCode = Keys.Enter Then
      _presentation.Accept(CStr(Me.Value))
    End If
  End Sub

  ''' <summary>
  ''' This runs on every change of Value. Assignments made while presenting data are not passed on;
  ''' other changes, such as user edits, are.
  ''' </summary>
  Private Sub DeviceParameterSingleNumericUpDown_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ValueChanged
    If _presenting Then Exit Sub
    _presentation.Accept(CStr(Me.Value))
  End Sub

  ''' <summary>
  ''' Returns the same object as Settings.
  ''' </summary>
  Public Overridable ReadOnly Property DiscoverSettings() As DevicePresentationSettings
    Get
      Return Me.Settings
    End Get
  End Property

  ''' <summary>
  ''' The getter returns Nothing when there is no presentation or its ToolSettings is not a
  ''' DevicePresentationSettings. The setter raises PresentationSettingsChanged only when the
  ''' reference actually changes.
  ''' </summary>
  Public Overridable Property Settings() As DevicePresentationSettings Implements IDevicePresentationToolSettings(Of DevicePresentationSettings).Settings
    Get
      If Presentation Is Nothing Then Return Nothing
      If Not TypeOf Presentation.ToolSettings Is DevicePresentationSettings Then Return Nothing
      Return Presentation.ToolSettings
    End Get
    Set(ByVal value As DevicePresentationSettings)
      If Presentation Is Nothing Then Exit Property
      If Presentation.ToolSettings IsNot value Then
        Presentation.ToolSettings = value
        RaisePresentationSettingsChanged()
      End If
    End Set
  End Property

  ''' <summary>
  ''' DirectCast means only a DeviceParameterPresentationComboBox or Nothing is accepted, and any
  ''' other DevicePresentation throws. On a change, the new presentation raises its own
  ''' PresentationChanged first, then this control does.
  ''' </summary>
  <Browsable(False), DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Overridable Property Presentation() As DevicePresentation Implements IDevicePresentationTool.Presentation
    Get
      Return _presentation
    End Get
    Set(ByVal value As DevicePresentation)
      If Not _presentation Is value Then
        _presentation = DirectCast(value, DeviceParameterPresentationComboBox)
        If Not _presentation Is Nothing Then Presentation.RaisePresentationChanged()
        RaisePresentationChanged()
      End If
    End Set
  End Property

  ''' <summary>
  ''' Because this field is WithEvents, assigning it moves every Handles _presentation handler in
  ''' this class to the new object.
  ''' </summary>
  Friend WithEvents _presentation As DeviceParameterPresentationComboBox

  ''' <summary>
  ''' True only while the presenting handler is assigning Value, Minimum and Maximum.
  ''' </summary>
  Private _presenting As Boolean

#End Region 'Presentation

#Region "IDevicePresentationTool"

  ''' <summary>
  ''' Reads Nothing without a presentation. Setting it raises PresentedObjectChanged only when the
  ''' reference differs.
  ''' </summary>
  Public Overridable Property PresentedObject() As Object Implements IDevicePresentationTool.PresentedObject
    Get
      If Not Presentation Is Nothing Then Return Presentation.PresentedObject
      Return Nothing
    End Get
    Set(ByVal value As Object)
      If Presentation Is Nothing Then Exit Property
      If Not Presentation.PresentedObject Is value Then
        Presentation.PresentedObject = value
        RaisePresentedObjectChanged()
      End If
    End Set
  End Property

  Public Event PresentationSourceObjectRaiseEvent(ByVal sender As Object, ByVal e As DALDATOR.Devices.RaiseEventArgs) Implements IDevicePresentationTool.PresentationSourceObjectRaiseEvent
  ''' <summary>
  ''' Raises the presentation's source-object event again with this control as sender.
  ''' </summary>
  Protected Overridable Sub _presentation__sourceobjectraisingEvent(ByVal e As DALDATOR.Devices.RaiseEventArgs) Handles _presentation.__sourceobjectraisingEvent
    RaiseEvent PresentationSourceObjectRaiseEvent(Me, e)
  End Sub

  Public Event PresentationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements IDevicePresentationTool.PresentationChanged
  Public Overridable Sub RaisePresentationChanged()
    RaiseEvent PresentationChanged(Me, EventArgs.Empty)
  End Sub

  Public Event PresentedObjectChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements IDevicePresentationTool.PresentedObjectChanged
  Public Overridable Sub RaisePresentedObjectChanged()
    RaiseEvent PresentedObjectChanged(Me, EventArgs.Empty)
  End Sub

  ''' <summary>
  ''' Per-setting changes inside the presentation are forwarded under this control's own event.
  ''' </summary>
  Private Sub _presentation_ToolSettingChanged(ByVal sender As Object, ByVal e As DevicePresentationSettingChangedEventArgs) Handles _presentation.ToolSettingChanged
    RaisePresentationSettingChanged(e)
  End Sub

  Public Event PresentationSettingChanged(ByVal sender As Object, ByVal e As DevicePresentationSettingChangedEventArgs) Implements IDevicePresentationTool.PresentationSettingChanged
  Public Overridable Sub RaisePresentationSettingChanged(ByVal e As DevicePresentationSettingChangedEventArgs)
    RaiseEvent PresentationSettingChanged(Me, e)
  End Sub

  Public Event PresentationSettingsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements IDevicePresentationTool.PresentationSettingsChanged
  Public Overridable Sub RaisePresentationSettingsChanged()
    RaiseEvent PresentationSettingsChanged(Me, EventArgs.Empty)
  End Sub

#End Region 'IDevicePresentationTool

#Region "IDeviceParameterPresentationTool"

#Region "PresentedParameter"

  ''' <summary>
  ''' Unlike PresentedObject, the setter raises PresentedParameterChanged even when the name is
  ''' unchanged. Without a presentation it does nothing.
  ''' </summary>
  Public Overridable Property PresentedParameter() As String Implements IDeviceParameterPresentationTool.PresentedParameter
    Get
      If _presentation Is Nothing Then Return Nothing
      Return _presentation.PresentedParameter
    End Get
    Set(ByVal value As String)
      If _presentation Is Nothing Then Exit Property
      _presentation.PresentedParameter = value
      RaisePresentedParameterChanged()
    End Set
  End Property

  Public ReadOnly Property PresentedParameterHeader() As ParameterHeader
    Get
      ' Presentation and _presentation return the same field, so this check guards the read on the
      ' next line.
      If Presentation Is Nothing Then Return Nothing
      Return _presentation.PresentedParameterHeader
    End Get
  End Property

  Public Event PresentedParameterChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements IDeviceParameterPresentationTool.PresentedParameterChanged
  Public Overridable Sub RaisePresentedParameterChanged()
    RaiseEvent PresentedParameterChanged(Me, EventArgs.Empty)
  End Sub

#End Region 'PresentedParameter

#Region "PresentedParameterProperty"
  Public Overridable Property PresentedParameterProperty() As DALDATOR.API.Parameter.Parameter.ParameterProperty Implements IDeviceParameterPresentationTool.PresentedParameterProperty
    Get
      ' Falls back to ParameterProperty.Setting when no presentation is attached.
      If _presentation Is Nothing Then Return DALDATOR.API.Parameter.Parameter.ParameterProperty.Setting
      Return _presentation.PresentedParameterProperty
    End Get
    Set(ByVal value As DALDATOR.API.Parameter.Parameter.ParameterProperty)
      If _presentation Is Nothing Then Exit Property
      _presentation.PresentedParameterProperty = value
      RaisePresentedParameterPropertyChanged()
    End Set
  End Property

  Public Event PresentedParameterPropertyChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements IDeviceParameterPresentationTool.PresentedParameterPropertyChanged
  Public Overridable Sub RaisePresentedParameterPropertyChanged()
    RaiseEvent PresentedParameterPropertyChanged(Me, EventArgs.Empty)
  End Sub
#End Region 'PresentedParameterProperty  

#Region "New design"

  Public Event QueueParameterTaskRequired(ByVal sender As Object, ByVal e As DALDATOR.Devices.RaiseEventArgs) Implements IDeviceParameterPresentationTool.QueueParameterTaskRequired
  ''' <summary>
  ''' Each handler in this region raises the matching presentation event again with this control as
  ''' sender and the same arguments.
  ''' </summary>
  Private Sub _presentation_QueueParameterTask_2(ByVal e As DALDATOR.Devices.RaiseEventArgs) Handles _presentation.QueueParameterTaskRequired
    RaiseQueueParameterTaskRequired(e)
  End Sub
  Public Overridable Sub RaiseQueueParameterTaskRequired(ByVal e As DALDATOR.Devices.RaiseEventArgs)
    RaiseEvent QueueParameterTaskRequired(Me, e)
  End Sub

  Public Event ReadParameterCompleted(ByVal sender As Object, ByVal e As DALDATOR.Devices.RaiseEventArgs) Implements IDeviceParameterPresentationTool.ReadParameterCompleted
  Private Sub _presentation_ReadParameterCompleted_2(ByVal e As DALDATOR.Devices.RaiseEventArgs) Handles _presentation.ReadParameterCompleted
    RaiseReadParameterCompleted(e)
  End Sub
  Public Overridable Sub RaiseReadParameterCompleted(ByVal e As DALDATOR.Devices.RaiseEventArgs)
    RaiseEvent ReadParameterCompleted(Me, e)
  End Sub

  Public Event PresentingData(ByVal sender As Object, ByVal e As DALDATOR.Devices.RaiseEventArgs) Implements IDeviceParameterPresentationTool.PresentingData
  Private Sub _presentation_PresentingData_2(ByVal e As DALDATOR.Devices.RaiseEventArgs) Handles _presentation.PresentingData
    RaisePresentingData(e)
  End Sub
  Public Overridable Sub RaisePresentingData(ByVal e As DALDATOR.Devices.RaiseEventArgs)
    RaiseEvent PresentingData(Me, e)
  End Sub

  Public Event ParameterValueChanged(ByVal sender As Object, ByVal e As DALDATOR.Devices.RaiseEventArgs) Implements IDeviceParameterPresentationTool.ParameterValueChanged
  Private Sub _presentation_ParameterValueChanged_2(ByVal e As DALDATOR.Devices.RaiseEventArgs) Handles _presentation.ParameterValueChanged
    RaiseParameterValueChanged(e)
  End Sub
  Public Overridable Sub RaiseParameterValueChanged(ByVal e As DALDATOR.Devices.RaiseEventArgs)
    RaiseEvent ParameterValueChanged(Me, e)
  End Sub

#End Region 'New design

#End Region 'IDeviceParameterPresentationTool

#Region "Property Hides"

  ''' <summary>
  ''' Visible is hidden from the property grid, IntelliSense and designer serialization, but it
  ''' still reads and writes the base property unchanged.
  ''' </summary>
  <Browsable(False), EditorBrowsable(ComponentModel.EditorBrowsableState.Never), DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Shadows Property Visible() As Boolean
    Get
      Return MyBase.Visible
    End Get
    Set(ByVal value As Boolean)
      MyBase.Visible = value
    End Set
  End Property

#End Region 'Property Hides

End Class

End Namespace
