' Lets the user pick one of the device manager's found ports and one of its device templates, then
' creates a device of that template's type on the port and adds it to the manager. Setting
' DeviceManager fills both drop-downs in the same order as FoundPorts and DevicesTemplates, so a
' selected index maps straight into those collections; it must be set before Add is clicked. One
' click handler serves both buttons and closes the dialog on every click.
Namespace Classes
''' <summary>
''' DeviceAddDialog dialog  used to add new device to device list
''' </summary>
''' <remarks>used to add new device to device list</remarks>
Public Class DeviceAddDialog

    Sub New()
        InitializeComponent()
        Me.Icon = Global.DALDATOR.Core.My.Resources.add_icon
        Me.AcceptButton = Me.Button_add
        Me.CancelButton = Me.Button_cancel
        ComboBox_port.DropDownStyle = ComboBoxStyle.DropDownList
        ComboBox_device.DropDownStyle = ComboBoxStyle.DropDownList
    End Sub

    Private WithEvents _deviceManager As INTERFACEs.IDeviceManager
    Private Sub Button_add_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_add.Click, Button_cancel.Click
        Try
            If sender Is Me.Button_add Then
                ' With nothing selected the handler returns early, but the outer Finally still
                ' closes the dialog.
                If ComboBox_port.SelectedIndex = -1 Then
                    Exit Sub
                End If
                If ComboBox_device.SelectedIndex = -1 Then
                    Exit Sub
                End If
                Dim newPORT = Me.DeviceManager.FoundPorts(ComboBox_port.SelectedIndex)
                ' Remembers whether the port was already open, so the Finally block closes it only
                ' if this handler opened it.
                Dim bIsOPEN = newPORT.IsOpen
                Try
                    If Not bIsOPEN Then
                        newPORT.Open()
                    End If
                    ' The template is used only for its runtime type: a new object is built
                    ' through that type's constructor taking the port, so a template type without
                    ' one makes this throw and the dialog returns Abort.
                    Dim newDevice = CType(Activator.CreateInstance(Me.DeviceManager.DevicesTemplates(ComboBox_device.SelectedIndex).GetType, newPORT), INTERFACEs.IDevice)
                    Me.DeviceManager.FoundDevices.Add(newDevice)
                    ' Announces the new device through the manager's discovery progress object, so
                    ' listeners see it as if it had been discovered.
                    Me.DeviceManager.DiscoverAsyncProgress.RaisDeviceAdded(New EventArgs.DiscoverDeviceEventArgs(newDevice, newPORT))
                    Me.DialogResult = DialogResult.OK
                Catch ex As Exception
                    DALDATOR.Core.SdkLogger.LogError(ex)
                    Me.DialogResult = DialogResult.Abort
                Finally
                    If Not bIsOPEN Then
                        newPORT.Close()
                    End If
                End Try
            ElseIf sender Is Me.Button_cancel Then
                Me.DialogResult = DialogResult.Cancel
            End If
        Catch ex As Exception
            DALDATOR.Core.SdkLogger.LogError(ex)
        Finally
            Me.Close()
        End Try
    End Sub

    <System.ComponentModel.Browsable(False),
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
    System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Public Property DeviceManager() As INTERFACEs.IDeviceManager
        Get
            Return _deviceManager
        End Get
        Set(ByVal value As INTERFACEs.IDeviceManager)
            ' Assigning the same manager again skips the refill, so current selections are kept.
            If Me._deviceManager Is value Then
                Return
            End If
            Me._deviceManager = value
            ComboBox_port.Items.Clear()
            For Each iPort In Me.DeviceManager.FoundPorts
                ComboBox_port.Items.Add(iPort.DisplayText)
            Next
            If ComboBox_port.Items.Count > 0 Then
                ' Preselects the first port so Add works without the user choosing one.
                ComboBox_port.SelectedIndex = 0
            End If


            ComboBox_device.Items.Clear()
            For Each idevice In Me.DeviceManager.DevicesTemplates
                ' The list shows each template's type name.
                ComboBox_device.Items.Add(idevice.GetType.Name)
            Next
            If ComboBox_device.Items.Count > 0 Then
                ComboBox_device.SelectedIndex = 0
            End If
        End Set
    End Property



End Class
End Namespace
