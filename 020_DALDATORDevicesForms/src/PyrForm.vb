' Shows a device presentation in a modal dialog that follows a save, load, delete or print run.
' While the run is going, its caption and icon change with progress events and the dialog cannot
' be closed. The form takes its DevicePresentation from the embedded DevicePyrControl. It relays
' that presentation's source-object events as its own PresentationSourceObjectRaiseEvent and
' handles them on the UI thread through Invoke. Settings and the presented object live on the
' presentation and are pushed to the control through change events. The second class wraps a
' selected list-tool element and gives null-safe defaults when there is none.
Imports System.ComponentModel
Imports System.Threading
Imports System.Drawing
Imports System.Windows.Forms
Imports DALDATOR.API
Imports DALDATOR.API.Pyr
Imports DALDATOR.Devices.Forms.Settings
Namespace DALDATOR.Devices.Forms
Public Class DevicePyrForm
  Inherits Form
  Implements Interfaces.IDevicePresentationTool
  Implements Interfaces.IDevicePresentationToolSettings(Of DevicePyrSettings)
  Implements Interfaces.IDeviceDesignModeProperty

  Friend _rect As Rectangle
  ''' <summary>
  ''' These Shared fields are used by every instance, so the short ShowDialog overload reopens the
  ''' dialog where the previous one was left. Both start as empty values, so the first dialog keeps
  ''' its designer start position.
  ''' </summary>
  Private Shared _lastlocation As Point
  Private Shared _lastsize As Size
  ''' <summary>
  ''' This event is signalled once from OnShown so a waiting thread learns the dialog is on screen.
  ''' </summary>
  Private _autoresetevent As AutoResetEvent
  ''' <summary>
  ''' This is set when a close is refused during a run; the next PyrSaveLoad event turns it into a
  ''' cancel and closes the form.
  ''' </summary>
  Private _bcancel As Boolean
  Sub New()

    ' This call is required by the designer.
    InitializeComponent()
    ' Add any initialization after the InitializeComponent() call.
    Text = ""
    ' Assigning through the property raises PresentationChanged and hands the same presentation
    ' back to the control.
    Presentation = DevicePyrControl1.Presentation
    Presentation.Parent = Me
    ' Making this the CancelButton lets Escape start the normal close path. Moving it off-screen
    ' keeps it working while hiding it.
    CancelButton = CancelButton1
    CancelButton1.Location = New Point(-1000, -1000)
  End Sub
  Private Sub DevicePyrForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
    If Presentation IsNot Nothing Then
      With Presentation
        ' While a run is active, the close is refused and only flagged; the form closes later from
        ' the event handler.
        If .PyrRunning = True Then
          e.Cancel = True
          _bcancel = True
          Exit Sub
        Else
          _bcancel = _bcancel
        End If
      End With
    End If

  End Sub
  Private Sub DevicePyrForm_PresentedObjectChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PresentedObjectChanged
    DevicePyrControl1.PresentedObject = PresentedObject
  End Sub
  Private Sub DevicePyrForm_PresentationSettingsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PresentationSettingsChanged
    DevicePyrControl1.Settings = Settings
  End Sub
  ''' <summary>
  ''' Events can come from the source object on another thread, so every UI change goes through
  ''' Invoke. Until the window handle exists, Invoke cannot be used, so the event is dropped.
  ''' </summary>
  Private Sub DevicePyrForm_PresentationSourceObjectRaiseEvent(ByVal sender As Object, ByVal e As RaiseEventArgs) Handles Me.PresentationSourceObjectRaiseEvent
    If Not IsHandleCreated Then Exit Sub
    Select Case e.EventName
      Case Enums.EventName.Exception
        Invoke(New WaitCallback(AddressOf errorhandler), e.e)
        Exit Sub
      Case Enums.EventName.PyrSaveLoad
        Dim saveLoadArgs As PyrSaveLoadEventArgs = DirectCast(e.e, PyrSaveLoadEventArgs)
        With saveLoadArgs
          If IsHandleCreated Then
            ' A pending close request is passed on by marking these args cancelled, and then the
            ' form is closed.
            If _bcancel Then
              .Cancel = True
              Invoke(New ThreadStart(AddressOf CloseMe))
              Exit Sub
            End If
            ' If the args already arrive cancelled, the form closes as well.
            If .Cancel Then
              Invoke(New ThreadStart(AddressOf CloseMe))
              Exit Sub
            End If
            Dim str As String = Nothing
            With .epyr
              ' Caption and icon change only on a begin event where the device changed or the file
              ' flag is set; other events leave them as they are.
              If .bbegin Then
                If .bdevchanged OrElse .efile.bsenfile Then
                  If .bsave Then
                    ' For a save with Name "Dev1" and mainfile ending in "a.pyr", this gives "Dev1
                    ' --> a.pyr". A load reverses the arrow, giving "a.pyr --> Dev1".
                    str = String.Format("{0} --> {1}", saveLoadArgs.Name, IO.Path.GetFileName(.mainfile))
                  ElseIf .bload Then
                    str = String.Format("{0} --> {1}", IO.Path.GetFileName(.mainfile), saveLoadArgs.Name)
                  ElseIf .bdelete Then
                    str = String.Format("{0} ""{1}""", saveLoadArgs.Name, IO.Path.GetFileName(.mainfile))
                  ElseIf .bprint Then
                    str = String.Format("{0} ""{1}""", saveLoadArgs.Name, IO.Path.GetFileName(.mainfile))
                  Else
                    str = "??"
                  End If
                  Invoke(New WaitCallback(AddressOf setFormText), str)
                  Invoke(New WaitCallback(AddressOf setFormIcon), saveLoadArgs)
                  Exit Sub
                End If
              End If

            End With
          End If
        End With
    End Select
  End Sub
  Private Sub setFormText(ByVal s As String)
    Text = s
  End Sub
  Private Sub setFormIcon(ByVal e As PyrSaveLoadEventArgs)
    With e.epyr
      ' The icon follows the same priority as the caption: save, then load, then delete. Print or
      ' no flag falls back to the pyr icon.
      Icon = If(.bsave, Resources22.save, If(.bload, Resources22.load, If(.bdelete, Resources22.del, Resources22.pyr)))
    End With
  End Sub
  ''' <summary>
  ''' Only a visible form takes the exception: it marks it handled, passes it to Py.HandleException
  ''' and closes. A hidden form leaves e untouched.
  ''' </summary>
  Private Overloads Sub errorhandler(ByVal e As ExceptionEventArgs)
    If Visible Then
      e.Handled = True
      Py.HandleException(Me, e.Exception)
      CloseMe()
    End If
  End Sub
  Private Sub CloseMe()
    ' The IsDisposed guard lets this be called more than once, for example from errorhandler and
    ' again from a later event.
    If Not IsDisposed Then MyBase.Dispose()
  End Sub

  Overloads Sub ShowDialog(ByVal presenobj As Object, ByRef bexpandthelist As Boolean, ByRef bdontshowmsgboxagain As Boolean, ByVal font As Font, Optional ByVal autoresetevent As AutoResetEvent = Nothing)
    ' _lastlocation and _lastsize are Shared and passed ByRef, so the last position and size are
    ' kept for every dialog opened through this overload.
    ShowDialog(_lastlocation, _lastsize, presenobj, bexpandthelist, bdontshowmsgboxagain, font, autoresetevent)
  End Sub
  ''' <summary>
  ''' Inputs are copied into Settings and the presentation before showing. The call blocks until the
  ''' dialog ends, and then the ByRef arguments receive the final placement and flags.
  ''' </summary>
  Overloads Sub ShowDialog(ByRef loc As Point, ByRef size As Size, ByVal presenobj As Object, ByRef bexpandthelist As Boolean, ByRef bdontshowmsgboxagain As Boolean, ByVal font As Font, Optional ByVal autoresetevent As AutoResetEvent = Nothing)
    Me.Font = font
    Me.Settings.bExpandTheList = bexpandthelist
    Me.Settings.bDontShowMsgBoxAgain = bdontshowmsgboxagain
    Me.PresentedObject = presenobj
    _autoresetevent = autoresetevent
    ' Comparing a Point or Size to Nothing tests for its empty value. Manual placement happens
    ' only when both are non-empty; loc (0,0) keeps the default start position even when a size is
    ' given.
    If loc <> Nothing Then
      If size <> Nothing Then
        Me.StartPosition = FormStartPosition.Manual
        Me.Location = loc
        Me.Size = size
      End If
    End If
    MyBase.ShowDialog()
    ' After CloseMe has disposed the form, nothing is copied back, and the ByRef arguments keep
    ' their incoming values.
    If Not Me.IsDisposed Then
      loc = Me.Location
      size = Me.Size
      bexpandthelist = Me.Settings.bExpandTheList
      bdontshowmsgboxagain = Me.Settings.bDontShowMsgBoxAgain
    End If
  End Sub
  Protected Overrides Sub OnShown(ByVal e As EventArgs)
    MyBase.OnShown(e)
    ' Set runs after the base raises Shown, and the reference is then dropped so the form no
    ' longer holds the caller's event.
    If _autoresetevent IsNot Nothing Then _autoresetevent.Set()
    _autoresetevent = Nothing
  End Sub
  Protected Overridable ReadOnly Property ToControl() As Control
    Get
      Return DevicePyrControl1
    End Get
  End Property

#Region "IDeviceDesignModeProperty"
  ''' <summary>
  ''' This always reports False, whatever the form's own design state is.
  ''' </summary>
  Private ReadOnly Property IDeviceDesignModeProperty_DesignMode() As Boolean Implements Interfaces.IDeviceDesignModeProperty.DesignMode
    Get
      Return False
    End Get
  End Property
#End Region
  ''' <summary>
  ''' Returns the same object as Settings, typed as the base settings class.
  ''' </summary>
  Public Overridable ReadOnly Property DiscoverSettings() As DevicePresentationSettings
    Get
      Return Settings
    End Get
  End Property
#Region "IDevicePresentationToolSettings"
  Public Overridable Property Settings() As DevicePyrSettings Implements Interfaces.IDevicePresentationToolSettings(Of DevicePyrSettings).Settings
    Get
      ' The result is Nothing both with no presentation and when ToolSettings is not a
      ' DevicePyrSettings.
      If Presentation Is Nothing Then Return Nothing
      Return TryCast(Presentation.ToolSettings, DevicePyrSettings)
    End Get
    Set(ByVal value As DevicePyrSettings)
      If Presentation IsNot Nothing Then
        ' The test compares references, so assigning the same object raises nothing. With no
        ' presentation, the value is ignored. The raised event pushes the settings into the
        ' control.
        If Not Presentation.ToolSettings Is value Then
          Presentation.ToolSettings = value
          RaisePresentationSettingsChanged()
        End If
      End If
    End Set
  End Property
#End Region
#Region "IDevicePresentationTool"

  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Overridable Property Presentation() As DevicePresentation Implements Interfaces.IDevicePresentationTool.Presentation
    Get
      Return _presentation
    End Get
    Set(ByVal value As DevicePresentation)
      ' The change event fires only for a different object, but the control below is updated on
      ' every assignment.
      If Not _presentation Is value Then
        _presentation = value
        If _presentation IsNot Nothing Then Presentation.RaisePresentationChanged()
        RaisePresentationChanged()
      End If
      If DevicePyrControl1 IsNot Nothing Then DevicePyrControl1.Presentation = value
    End Set
  End Property
  ''' <summary>
  ''' WithEvents makes the Handles clauses follow whichever presentation is current, and they are
  ''' rewired on each reassignment.
  ''' </summary>
  Friend WithEvents _presentation As DevicePresentation
  Public Overridable Property PresentedObject() As Object Implements Interfaces.IDevicePresentationTool.PresentedObject
    Get
      If Presentation IsNot Nothing Then Return Presentation.PresentedObject
      Return Nothing

    End Get
    Set(ByVal value As Object)
      If Presentation IsNot Nothing Then
        ' The test compares references; no presentation means the value is discarded without an
        ' event.
        If Presentation.PresentedObject IsNot value Then
          Presentation.PresentedObject = value
          RaisePresentedObjectChanged()
        End If
      End If
    End Set
  End Property
  ''' <summary>
  ''' The form's own handler subscribes to the relayed event, so an override that skips this
  ''' RaiseEvent also stops the form's caption, icon and close handling.
  ''' </summary>
  Protected Overridable Sub _presentation__sourceobjectraisingEvent(ByVal e As RaiseEventArgs) Handles _presentation.__sourceobjectraisingEvent
    RaiseEvent PresentationSourceObjectRaiseEvent(Me, e)

  End Sub
  Public Event PresentationSourceObjectRaiseEvent(ByVal sender As Object, ByVal e As RaiseEventArgs) Implements Interfaces.IDevicePresentationTool.PresentationSourceObjectRaiseEvent
  Overridable Sub RaisePresentationChanged()
    RaiseEvent PresentationChanged(Me, EventArgs.Empty)
  End Sub
  Public Event PresentationChanged(ByVal sender As Object, ByVal e As EventArgs) Implements Interfaces.IDevicePresentationTool.PresentationChanged
  Overridable Sub RaisePresentedObjectChanged()
    RaiseEvent PresentedObjectChanged(Me, EventArgs.Empty)
  End Sub
  Public Event PresentedObjectChanged(ByVal sender As Object, ByVal e As EventArgs) Implements Interfaces.IDevicePresentationTool.PresentedObjectChanged

  Private Sub _presentation_ToolSettingChanged(ByVal sender As Object, ByVal e As DevicePresentationSettingChangedEventArgs) Handles _presentation.ToolSettingChanged
    RaisePresentationSettingChanged(e)
  End Sub
  Overridable Sub RaisePresentationSettingChanged(e As DALDATOR.Devices.Forms.Settings.DevicePresentationSettingChangedEventArgs)
    RaiseEvent PresentationSettingChanged(Me, e)
  End Sub
  Public Event PresentationSettingChanged(sender As Object, e As Global.DALDATOR.Devices.Forms.Settings.DevicePresentationSettingChangedEventArgs) Implements Global.DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool.PresentationSettingChanged
  Overridable Sub RaisePresentationSettingsChanged()
    RaiseEvent PresentationSettingsChanged(Me, EventArgs.Empty)
  End Sub
  Public Event PresentationSettingsChanged(ByVal sender As Object, ByVal e As EventArgs) Implements Interfaces.IDevicePresentationTool.PresentationSettingsChanged
#End Region

End Class
''' <summary>
''' Each property reads the wrapped element on every call. When the element is Nothing, they return
''' False, Nothing, -1 or Color.Empty instead.
''' </summary>
<DebuggerNonUserCode()> _
Public Class SelectedElementChangedEventArgs
  Inherits EventArgs
  Friend _node As IDeviceListToolElement

  Public Sub New(ByVal node As IDeviceListToolElement)
    _node = node
  End Sub

  Public ReadOnly Property SelectedElement() As IDeviceListToolElement
    Get
      Return _node
    End Get
  End Property

  Public ReadOnly Property IsPortNode() As Boolean
    Get
      If SelectedElement Is Nothing Then Return False
      Return SelectedElement.IsPortNode
    End Get
  End Property
  Public ReadOnly Property IsDeviceNode() As Boolean
    Get
      If SelectedElement Is Nothing Then Return False
      Return SelectedElement.IsDeviceNode
    End Get
  End Property
  Public ReadOnly Property IsSensorNode() As Boolean
    Get
      If SelectedElement Is Nothing Then Return False
      Return SelectedElement.IsSensorNode
    End Get
  End Property
  Public ReadOnly Property IsParameterNode() As Boolean
    Get
      If SelectedElement Is Nothing Then Return False
      Return SelectedElement.IsParameterNode
    End Get
  End Property
  Public ReadOnly Property SourceObject() As Py
    Get
      If SelectedElement Is Nothing Then Return Nothing
      Return SelectedElement.SourceObject
    End Get
  End Property
  Public ReadOnly Property TopLevelDevice() As Device
    Get
      If SelectedElement Is Nothing Then Return Nothing
      Return SelectedElement.TopLevelDevice
    End Get
  End Property
  Public ReadOnly Property ParameterHeader() As ParameterHeader
    Get
      If SelectedElement Is Nothing Then Return Nothing
      Return SelectedElement.ParameterHeader
    End Get
  End Property
  ''' <summary>
  ''' Here -1 means no element is selected.
  ''' </summary>
  Public ReadOnly Property SelectedNodeIndex() As Integer
    Get
      If SelectedElement Is Nothing Then Return -1
      Return SelectedElement.SelectedNodeIndex
    End Get
  End Property

  Public ReadOnly Property SelectedNodeNumber() As Integer
    Get
      If SelectedElement Is Nothing Then Return -1
      Return SelectedElement.SelectedNodeNumber
    End Get
  End Property

  Public ReadOnly Property SelectedNodeColor() As Color
    Get
      If SelectedElement Is Nothing Then Return Color.Empty
      Return SelectedElement.SelectedNodeColor
    End Get
  End Property
End Class
End Namespace
