' Combines a discovery control and a measurement control into one user control that shares a
' single device manager between them and hosts the selected device's parameter panel. Events from
' both children are re-raised with this control as sender, and discovery start or device
' deselection first empties the parameter panel. The DeviceManager property keeps no field of its
' own: it reads the manager from the discovery control and writes it to both children, then
' refreshes state. setState shows an error icon while no manager is set and re-runs itself on the
' manager's form thread when called from another thread.
Imports DALDATOR.Core.Interfaces

Namespace Classes
Partial Public Class DeviceControl

  Public Shadows Event _DiscoverBegin(ByVal sender As Object, ByVal e As EventArgs.DiscoverBeginEventArgs)
  Public Shadows Event _DiscoverCompleted(ByVal sender As Object, ByVal e As System.EventArgs)
  Public Shadows Event _LoadParameterRequired(ByVal sender As Object, ByVal e As EventArgs.LoadParameterRequiredEventArgs)
  Public Shadows Event _DeviceDeselected(ByVal sender As Object, ByVal e As System.EventArgs)

  Public Shadows Event _MeasurementStarted(ByVal sender As Object, ByVal e As System.EventArgs)
  Public Shadows Event _MeasurementStopped(ByVal sender As Object, ByVal e As System.EventArgs)

  Public Sub New()

    MyBase.New()

    ' Dieser Aufruf ist für den Designer erforderlich.

    InitializeComponent()

    ' Going through the property setter gives both child controls the same new manager instance.
    Me.DeviceManager = New DeviceManager

    ' Moves the inner explorer's status strip onto this control so it shows at this level.
    Me.MeasurementControl1.ExplorerEx1.StatusStrip.Parent = Me

    setState()
  End Sub

#Region "Private Methoden"

  Private Sub MeasurementControl1__MeasurementStarted(ByVal sender As Object, ByVal e As System.EventArgs) Handles MeasurementControl1._MeasurementStarted
    RaiseEvent _MeasurementStarted(Me, e)
  End Sub

  Private Sub MeasurementControl1__MeasurementStopped(ByVal sender As Object, ByVal e As System.EventArgs) Handles MeasurementControl1._MeasurementStopped
    RaiseEvent _MeasurementStopped(Me, e)
  End Sub

  Private Sub DiscoverControl1__DiscoverBegin(ByVal sender As Object, ByVal e As EventArgs.DiscoverBeginEventArgs) Handles DiscoverControl1._DiscoverBegin
    ' Removes the previous device's parameter panel before discovery restarts.
    Panel_parametrierung.Controls.Clear()

    RaiseEvent _DiscoverBegin(Me, e)
  End Sub

  Private Sub DiscoverControl1__DiscoverCompleted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DiscoverControl1._DiscoverCompleted
    RaiseEvent _DiscoverCompleted(Me, e)
  End Sub

  Private Sub DiscoverControl1__DeviceDeselected(ByVal sender As Object, ByVal e As System.EventArgs) Handles DiscoverControl1._DeviceDeselected
    Panel_parametrierung.Controls.Clear()
    RaiseEvent _DeviceDeselected(Me, e)
  End Sub

  ''' <summary>
  ''' Loads the parameters.
  ''' </summary>
  Private Sub DiscoverControl1__LoadParameterRequired(ByVal sender As Object, ByVal e As EventArgs.LoadParameterRequiredEventArgs) Handles DiscoverControl1._LoadParameterRequired

    Select Case 0
      Case 0
        ' Replaces any shown parameter panel with the selected device's panel, fills the area with
        ' it, and only then loads its parameters, so the values go into the panel that is on
        ' screen.
        Panel_parametrierung.Controls.Clear()
        Panel_parametrierung.Controls.Add(e.SelectedParamPanel)
        e.SelectedParamPanel.ToControl.Dock = DockStyle.Fill
        e.LoadParameters()

      Case 1
        e.LoadParameters()
        e.ShowParameterDialog()

    End Select

    RaiseEvent _LoadParameterRequired(Me, e)

  End Sub

#End Region

#Region "Public Methoden"

  Public Sub Discover()
    DiscoverControl1.Discover()
  End Sub

  Public Sub CancelDiscover()
    DiscoverControl1.CancelDiscover()
  End Sub

  Public Sub MeasuringStop()
    MeasurementControl1.DeviceManager.Measurement.MeasuringStop()
  End Sub

  Friend Sub setState()

    ' A missing manager or form skips marshaling; otherwise an off-thread call re-enters on the
    ' form's thread and the current call returns.
    If (Not Me.DeviceManager Is Nothing) AndAlso (Not Me.DeviceManager.InvokableForm Is Nothing) AndAlso (Me.DeviceManager.InvokableForm.InvokeRequired) Then
      Me.DeviceManager.InvokableForm.Invoke(New System.Threading.ThreadStart(AddressOf Me.setState))
      Exit Sub
    End If

    Try
      ' Error Provider
      Me.ErrorProvider1.SetIconPadding(Me, -20)
      Me.ErrorProvider1.SetIconAlignment(Me, ErrorIconAlignment.TopRight)

      If Me.DeviceManager Is Nothing Then
        Me.ErrorProvider1.SetError(Me, "<DeviceManager=null>")
      Else
        Try
          ' Any error left from a missing manager is removed; exceptions from clearing are
          ' ignored.
          Me.ErrorProvider1.Clear()
        Catch ex As Exception
        End Try
      End If

      If DiscoverControl1 Is Nothing Then
        ' keine Meldung, derzeit
        Exit Sub
      End If

    Catch ex As Exception
      SdkLogger.LogError(ex)
    End Try

  End Sub

#End Region

#Region "Properties"

  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)> _
  Public Property DeviceManager() As INTERFACEs.IDeviceManager
    Get
      ' Before the designer has created the discovery control there is no manager to return.
      If (Me.DiscoverControl1 Is Nothing) Then
        Return Nothing
      End If
      Return Me.DiscoverControl1.DeviceManager
    End Get
    Set(ByVal value As INTERFACEs.IDeviceManager)

      ' Compared with the discovery control's current manager, so assigning the same instance
      ' again does nothing and skips setState.
      If (Me.DeviceManager Is value) Then
        Exit Property
      End If

      Me.DiscoverControl1.DeviceManager = value
      Me.MeasurementControl1.DeviceManager = value
      setState()
    End Set
  End Property

  Public ReadOnly Property DiscoverRunning() As Boolean
    Get
      Return Me.DiscoverControl1.DiscoverRunning
    End Get
  End Property

  Public ReadOnly Property MeasuringRunning() As Boolean
    Get
      ' Reads through the measurement control's manager, which the setter keeps identical to the
      ' discovery control's.
      Return Me.MeasurementControl1.DeviceManager.Measurement.MeasuringRunning
    End Get
  End Property

#End Region

End Class
End Namespace
