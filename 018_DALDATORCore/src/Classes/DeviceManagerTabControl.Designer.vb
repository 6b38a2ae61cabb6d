Namespace Classes

Partial Class DeviceManagerTabControl
    Inherits System.Windows.Forms.UserControl

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        Call MyBase.Dispose(disposing)

        If (Not (Me._deviceManager Is Nothing)) Then
            Me._deviceManager.Dispose()
        End If

        Me._deviceManager = Nothing


        Me._tabControl?.ImageList?.Images?.Clear()
        ObjectEx.Dispose(Me._tabControl.ImageList)
        _image16_Fazit = Nothing
        _image16_USBs = Nothing
        _image16_DRVs__installed = Nothing
        _image16_DRVs__setup = Nothing
        _image16_Error = Nothing
        _image16_Warning = Nothing
        _image16_Info = Nothing
        ObjectEx.Dispose(_window_progress_DRVs__setup, True)
        ObjectEx.Dispose(_window_progress_DRVs__installed, True)
        ObjectEx.Dispose(_window_progress_USBs, True)
        ObjectEx.Dispose(_window_waitSignal_devcon, True)
        ObjectEx.Dispose(_window_waitSignal_dpinst, True)

        ObjectEx.Dispose(_messageBoxWindow, True)

    End Sub

    Private Sub InitializeComponent()
        Me._tabControl = New System.Windows.Forms.TabControl()
        Me._tabpage_fazit = New System.Windows.Forms.TabPage()
        Me._tabpage_DRVs__setup = New System.Windows.Forms.TabPage()
        Me._window_DRVs__setup = New DALDATOR.Core.Classes.DeviceManagerSplittedWindow__DRVs()
        Me._tabpage_DRVs__installed = New System.Windows.Forms.TabPage()
        Me._window_DRVs__installed = New DALDATOR.Core.Classes.DeviceManagerSplittedWindow__DRVs()
        Me._tabpage_USBs = New System.Windows.Forms.TabPage()
        Me._window_USBs = New DALDATOR.Core.Classes.DeviceManagerSplittedWindow__USBs()
        Me._window_Fazit = New DALDATOR.Core.Classes.DeviceManagerWindowWithBtns__Fazit()
        Me._tabControl.SuspendLayout()
        Me._tabpage_fazit.SuspendLayout()
        Me._tabpage_DRVs__setup.SuspendLayout()
        Me._tabpage_DRVs__installed.SuspendLayout()
        Me._tabpage_USBs.SuspendLayout()
        Me.SuspendLayout()
        '
        '_tabControl
        '
        Me._tabControl.Controls.Add(Me._tabpage_fazit)
        Me._tabControl.Controls.Add(Me._tabpage_DRVs__setup)
        Me._tabControl.Controls.Add(Me._tabpage_DRVs__installed)
        Me._tabControl.Controls.Add(Me._tabpage_USBs)
        Me._tabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me._tabControl.Location = New System.Drawing.Point(0, 0)
        Me._tabControl.Name = "_tabControl"
        Me._tabControl.SelectedIndex = 0
        Me._tabControl.Size = New System.Drawing.Size(437, 345)
        Me._tabControl.TabIndex = 0
        '
        '_tabpage_fazit
        '
        Me._tabpage_fazit.Controls.Add(Me._window_Fazit)
        Me._tabpage_fazit.Location = New System.Drawing.Point(4, 22)
        Me._tabpage_fazit.Name = "_tabpage_fazit"
        Me._tabpage_fazit.Padding = New System.Windows.Forms.Padding(3)
        Me._tabpage_fazit.Size = New System.Drawing.Size(429, 319)
        Me._tabpage_fazit.TabIndex = 2
        Me._tabpage_fazit.Text = "Summary"
        Me._tabpage_fazit.UseVisualStyleBackColor = True
        '
        '_tabpage_DRVs__setup
        '
        Me._tabpage_DRVs__setup.Controls.Add(Me._window_DRVs__setup)
        Me._tabpage_DRVs__setup.Location = New System.Drawing.Point(4, 22)
        Me._tabpage_DRVs__setup.Name = "_tabpage_DRVs__setup"
        Me._tabpage_DRVs__setup.Padding = New System.Windows.Forms.Padding(3)
        Me._tabpage_DRVs__setup.Size = New System.Drawing.Size(429, 319)
        Me._tabpage_DRVs__setup.TabIndex = 4
        Me._tabpage_DRVs__setup.Text = "Setup drivers"
        Me._tabpage_DRVs__setup.UseVisualStyleBackColor = True
        '
        '_window_DRVs__setup
        '
        Me._window_DRVs__setup.Dock = System.Windows.Forms.DockStyle.Fill
        Me._window_DRVs__setup.Items = Nothing
        Me._window_DRVs__setup.Location = New System.Drawing.Point(3, 3)
        Me._window_DRVs__setup.Name = "_window_DRVs__setup"
        Me._window_DRVs__setup.Size = New System.Drawing.Size(423, 313)
        Me._window_DRVs__setup.TabIndex = 0
        '
        '_tabpage_DRVs__installed
        '
        Me._tabpage_DRVs__installed.Controls.Add(Me._window_DRVs__installed)
        Me._tabpage_DRVs__installed.Location = New System.Drawing.Point(4, 22)
        Me._tabpage_DRVs__installed.Name = "_tabpage_DRVs__installed"
        Me._tabpage_DRVs__installed.Padding = New System.Windows.Forms.Padding(3)
        Me._tabpage_DRVs__installed.Size = New System.Drawing.Size(429, 319)
        Me._tabpage_DRVs__installed.TabIndex = 3
        Me._tabpage_DRVs__installed.Text = "Installed driver"
        Me._tabpage_DRVs__installed.UseVisualStyleBackColor = True
        '
        '_window_DRVs__installed
        '
        Me._window_DRVs__installed.Dock = System.Windows.Forms.DockStyle.Fill
        Me._window_DRVs__installed.Items = Nothing
        Me._window_DRVs__installed.Location = New System.Drawing.Point(3, 3)
        Me._window_DRVs__installed.Name = "_window_DRVs__installed"
        Me._window_DRVs__installed.Size = New System.Drawing.Size(423, 313)
        Me._window_DRVs__installed.TabIndex = 0
        '
        '_tabpage_USBs
        '
        Me._tabpage_USBs.Controls.Add(Me._window_USBs)
        Me._tabpage_USBs.Location = New System.Drawing.Point(4, 22)
        Me._tabpage_USBs.Name = "_tabpage_USBs"
        Me._tabpage_USBs.Padding = New System.Windows.Forms.Padding(3)
        Me._tabpage_USBs.Size = New System.Drawing.Size(429, 319)
        Me._tabpage_USBs.TabIndex = 0
        Me._tabpage_USBs.Text = "Found USB"
        Me._tabpage_USBs.UseVisualStyleBackColor = True
        '
        '_window_USBs
        '
        Me._window_USBs.Dock = System.Windows.Forms.DockStyle.Fill
        Me._window_USBs.Items = Nothing
        Me._window_USBs.Location = New System.Drawing.Point(3, 3)
        Me._window_USBs.Name = "_window_USBs"
        Me._window_USBs.Size = New System.Drawing.Size(423, 313)
        Me._window_USBs.TabIndex = 0
        '
        '_window_Fazit
        '
        Me._window_Fazit.T = Nothing
        Me._window_Fazit.Dock = System.Windows.Forms.DockStyle.Fill
        Me._window_Fazit.Location = New System.Drawing.Point(3, 3)
        Me._window_Fazit.Name = "_window_Fazit"
        Me._window_Fazit.Size = New System.Drawing.Size(423, 313)
        Me._window_Fazit.TabIndex = 0
        '
        'DeviceManagerTabControl
        '
        Me.Controls.Add(Me._tabControl)
        Me.Name = "DeviceManagerTabControl"
        Me.Size = New System.Drawing.Size(437, 345)
        Me._tabControl.ResumeLayout(False)
        Me._tabpage_fazit.ResumeLayout(False)
        Me._tabpage_DRVs__setup.ResumeLayout(False)
        Me._tabpage_DRVs__installed.ResumeLayout(False)
        Me._tabpage_USBs.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _tabControl As System.Windows.Forms.TabControl
    Friend WithEvents _tabpage_USBs As System.Windows.Forms.TabPage
    Friend WithEvents _window_USBs As DALDATOR.Core.Classes.DeviceManagerSplittedWindow__USBs
    Friend WithEvents _tabpage_fazit As System.Windows.Forms.TabPage

    Friend WithEvents _deviceManager As INTERFACEs.IDeviceManager
    Friend WithEvents _window_progress_DRVs__setup As Classes.DeviceManagerNotifyWindow__Progress
    Friend WithEvents _window_progress_DRVs__installed As Classes.DeviceManagerNotifyWindow__Progress
    Friend WithEvents _window_progress_USBs As Classes.DeviceManagerNotifyWindow__Progress
    Friend WithEvents _window_waitSignal_devcon As Classes.DeviceManagerNotifyWindow__WaitSignal__Wrapper
    Friend WithEvents _window_waitSignal_dpinst As Classes.DeviceManagerNotifyWindow__WaitSignal__Wrapper
    Friend WithEvents _window_waitSignal_findSolution As Classes.DeviceManagerNotifyWindow__WaitSignal__FindSolution
    Friend WithEvents _window_waitSignal_deviceManager As Classes.DeviceManagerNotifyWindow__WaitSignal__DeviceManager
    Friend WithEvents _window_DRVs__installed As Classes.DeviceManagerSplittedWindow__DRVs
    Friend WithEvents _tabpage_DRVs__installed As System.Windows.Forms.TabPage
    Friend WithEvents _window_DRVs__setup As Classes.DeviceManagerSplittedWindow__DRVs
    Friend WithEvents _tabpage_DRVs__setup As System.Windows.Forms.TabPage
    Friend WithEvents _messageBoxWindow As Classes.DeviceManagerNotifyWindow__MessageBox
    Friend WithEvents _window_drvInstaller As Classes.DeviceManagerNotifyWindow__drvInstaller
    Friend WithEvents _window_Fazit As Classes.DeviceManagerWindowWithBtns__Fazit
End Class
End Namespace
