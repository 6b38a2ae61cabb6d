Imports DALDATOR.Framework.Core.Classes
Namespace DALDATOR.Devices.Forms
Partial Friend Class DeviceParameterDisplayWithThresholdsTrackBarDoubleControl
    Inherits System.Windows.Forms.UserControl

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Call MyBase.Dispose(disposing)
        Me.__form = Nothing
    End Sub

    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DevicePresentationSettings1 As DALDATOR.Devices.Forms.Settings.DevicePresentationSettings = New DALDATOR.Devices.Forms.Settings.DevicePresentationSettings
        Dim DevicePresentationSettings2 As DALDATOR.Devices.Forms.Settings.DevicePresentationSettings = New DALDATOR.Devices.Forms.Settings.DevicePresentationSettings
        Me.DeviceParameterFunctionSelectorHot = New DALDATOR.Devices.Forms.DeviceParameterFunctionSelector
        Me.DeviceParameterFunctionSelectorCld = New DALDATOR.Devices.Forms.DeviceParameterFunctionSelector
        Me.Button_RangeMax = New System.Windows.Forms.Button
        Me.Button_RangeMin = New System.Windows.Forms.Button
        Me.Button_SwitchContactCld = New System.Windows.Forms.Button
        Me.Button_SwitchContactHot = New System.Windows.Forms.Button
        Me.DaldatorTrackBarDoubleControl1 = New DALDATOR.Framework.Core.Classes.DALDATORTrackBarDoubleControl
        Me._carsys = New DALDATOR.Core.Obsolete.Classes._DaldatorCarSystemControl
        Me.Button_SwitchContactCldHys = New System.Windows.Forms.Button
        Me.Button_SwitchContactHotHys = New System.Windows.Forms.Button
        CType(Me._carsys, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DeviceParameterFunctionSelectorHot
        '
        Me.DeviceParameterFunctionSelectorHot.AllowDrop = True
        Me.DeviceParameterFunctionSelectorHot.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DeviceParameterFunctionSelectorHot.FormattingEnabled = True
        Me.DeviceParameterFunctionSelectorHot.Location = New System.Drawing.Point(3, 48)
        Me.DeviceParameterFunctionSelectorHot.Name = "DeviceParameterFunctionSelectorHot"
        Me.DeviceParameterFunctionSelectorHot.PresentedFunction = "DO"
        Me.DeviceParameterFunctionSelectorHot.PresentedObject = Nothing
        DevicePresentationSettings1.bAutoSelectParameter = False
        DevicePresentationSettings1.bAutoSelectSourceObject = False
        DevicePresentationSettings1.b7Bits = False
        DevicePresentationSettings1.bRefreshSensorCount = True
        DevicePresentationSettings1.DiscDevMax = 32
        DevicePresentationSettings1.DiscAdr = "99"
        DevicePresentationSettings1.DiscBaud = -1
        DevicePresentationSettings1.DiscPort = Nothing
        DevicePresentationSettings1.bKeepPortOpened = True
        DevicePresentationSettings1.bMenuStripVisible = True
        DevicePresentationSettings1.Name = Nothing
        DevicePresentationSettings1.Parent = Me.DeviceParameterFunctionSelectorHot
        DevicePresentationSettings1.DiscPortType = New DALDATOR.API.Port.Port.PORT_TYPE
        Me.DeviceParameterFunctionSelectorHot.Settings = DevicePresentationSettings1
        Me.DeviceParameterFunctionSelectorHot.Size = New System.Drawing.Size(54, 21)
        Me.DeviceParameterFunctionSelectorHot.TabIndex = 14
        '
        'DeviceParameterFunctionSelectorCld
        '
        Me.DeviceParameterFunctionSelectorCld.AllowDrop = True
        Me.DeviceParameterFunctionSelectorCld.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DeviceParameterFunctionSelectorCld.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DeviceParameterFunctionSelectorCld.FormattingEnabled = True
        Me.DeviceParameterFunctionSelectorCld.Location = New System.Drawing.Point(3, 393)
        Me.DeviceParameterFunctionSelectorCld.Name = "DeviceParameterFunctionSelectorCld"
        Me.DeviceParameterFunctionSelectorCld.PresentedFunction = "DO"
        Me.DeviceParameterFunctionSelectorCld.PresentedObject = Nothing
        DevicePresentationSettings2.bAutoSelectParameter = False
        DevicePresentationSettings2.bAutoSelectSourceObject = False
        DevicePresentationSettings2.b7Bits = False
        DevicePresentationSettings2.bRefreshSensorCount = True
        DevicePresentationSettings2.DiscDevMax = 32
        DevicePresentationSettings2.DiscAdr = "99"
        DevicePresentationSettings2.DiscBaud = -1
        DevicePresentationSettings2.DiscPort = Nothing
        DevicePresentationSettings2.bKeepPortOpened = True
        DevicePresentationSettings2.bMenuStripVisible = True
        DevicePresentationSettings2.Name = Nothing
        DevicePresentationSettings2.Parent = Me.DeviceParameterFunctionSelectorCld
        DevicePresentationSettings2.DiscPortType = New DALDATOR.API.Port.Port.PORT_TYPE
        Me.DeviceParameterFunctionSelectorCld.Settings = DevicePresentationSettings2
        Me.DeviceParameterFunctionSelectorCld.Size = New System.Drawing.Size(54, 21)
        Me.DeviceParameterFunctionSelectorCld.TabIndex = 14
        '
        'Button_RangeMax
        '
        Me.Button_RangeMax.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_RangeMax.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button_RangeMax.Location = New System.Drawing.Point(2, 7)
        Me.Button_RangeMax.Name = "Button_RangeMax"
        Me.Button_RangeMax.Size = New System.Drawing.Size(56, 20)
        Me.Button_RangeMax.TabIndex = 4
        Me.Button_RangeMax.Text = "9999°C"
        Me.Button_RangeMax.UseVisualStyleBackColor = True
        '
        'Button_RangeMin
        '
        Me.Button_RangeMin.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button_RangeMin.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_RangeMin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button_RangeMin.Location = New System.Drawing.Point(2, 435)
        Me.Button_RangeMin.Name = "Button_RangeMin"
        Me.Button_RangeMin.Size = New System.Drawing.Size(56, 20)
        Me.Button_RangeMin.TabIndex = 4
        Me.Button_RangeMin.Text = "9999°C"
        Me.Button_RangeMin.UseVisualStyleBackColor = True
        '
        'Button_SwitchContactCld
        '
        Me.Button_SwitchContactCld.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button_SwitchContactCld.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_SwitchContactCld.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button_SwitchContactCld.Location = New System.Drawing.Point(2, 415)
        Me.Button_SwitchContactCld.Name = "Button_SwitchContactCld"
        Me.Button_SwitchContactCld.Size = New System.Drawing.Size(56, 20)
        Me.Button_SwitchContactCld.TabIndex = 4
        Me.Button_SwitchContactCld.Text = "9999°C"
        Me.Button_SwitchContactCld.UseVisualStyleBackColor = True
        '
        'Button_SwitchContactHot
        '
        Me.Button_SwitchContactHot.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_SwitchContactHot.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button_SwitchContactHot.Location = New System.Drawing.Point(2, 27)
        Me.Button_SwitchContactHot.Name = "Button_SwitchContactHot"
        Me.Button_SwitchContactHot.Size = New System.Drawing.Size(56, 20)
        Me.Button_SwitchContactHot.TabIndex = 4
        Me.Button_SwitchContactHot.Text = "9999°C"
        Me.Button_SwitchContactHot.UseVisualStyleBackColor = True
        '
        'DaldatorTrackBarDoubleControl1
        '
        Me.DaldatorTrackBarDoubleControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DaldatorTrackBarDoubleControl1.DrawnStyle = DALDATOR.Framework.Core.Enums.TrackBarDrawnStyle.ThumbOnSides
        Me.DaldatorTrackBarDoubleControl1.Location = New System.Drawing.Point(117, 3)
        Me.DaldatorTrackBarDoubleControl1.Maximum = 10
        Me.DaldatorTrackBarDoubleControl1.MinDiff = 1
        Me.DaldatorTrackBarDoubleControl1.Minimum = 0
        Me.DaldatorTrackBarDoubleControl1.Name = "DaldatorTrackBarDoubleControl1"
        Me.DaldatorTrackBarDoubleControl1.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.DaldatorTrackBarDoubleControl1.Size = New System.Drawing.Size(32, 458)
        Me.DaldatorTrackBarDoubleControl1.SmallChange = 1
        Me.DaldatorTrackBarDoubleControl1.TabIndex = 8
        Me.DaldatorTrackBarDoubleControl1.Text = "DaldatorTrackBarDoubleControl1"
        Me.DaldatorTrackBarDoubleControl1.ValueHigh = 10
        Me.DaldatorTrackBarDoubleControl1.ValueLow = 0
        '
        '_carsys
        '
        Me._carsys.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._carsys.CopyClipDocumentName = "DALDATOR.CarSystemControl3.5.0.28"
        Me._carsys.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._carsys.Location = New System.Drawing.Point(64, 8)
        Me._carsys.Name = "_carsys"
        Me._carsys.RangeXdisplayFormat = "{time}/{date}/{sw}"
        Me._carsys.RangeXgridAuto = True
        Me._carsys.RangeYdisplayFormat = Nothing
        Me._carsys.RangeYgridAuto = True
        Me._carsys.Size = New System.Drawing.Size(45, 446)
        Me._carsys.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me._carsys.TabIndex = 13
        Me._carsys.TabPage = Nothing
        Me._carsys.TabStop = False
        '
        'Button_SwitchContactCldHys
        '
        Me.Button_SwitchContactCldHys.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button_SwitchContactCldHys.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_SwitchContactCldHys.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button_SwitchContactCldHys.Location = New System.Drawing.Point(2, 372)
        Me.Button_SwitchContactCldHys.Name = "Button_SwitchContactCldHys"
        Me.Button_SwitchContactCldHys.Size = New System.Drawing.Size(56, 20)
        Me.Button_SwitchContactCldHys.TabIndex = 4
        Me.Button_SwitchContactCldHys.Text = "9999°C"
        Me.Button_SwitchContactCldHys.UseVisualStyleBackColor = True
        '
        'Button_SwitchContactHotHys
        '
        Me.Button_SwitchContactHotHys.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_SwitchContactHotHys.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button_SwitchContactHotHys.Location = New System.Drawing.Point(2, 70)
        Me.Button_SwitchContactHotHys.Name = "Button_SwitchContactHotHys"
        Me.Button_SwitchContactHotHys.Size = New System.Drawing.Size(56, 20)
        Me.Button_SwitchContactHotHys.TabIndex = 15
        Me.Button_SwitchContactHotHys.Text = "9999°C"
        Me.Button_SwitchContactHotHys.UseVisualStyleBackColor = True
        '
        'DeviceParameterDisplayWithThresholdsTrackBarDoubleControl
        '
        Me.Controls.Add(Me.Button_SwitchContactHotHys)
        Me.Controls.Add(Me.DeviceParameterFunctionSelectorCld)
        Me.Controls.Add(Me.DeviceParameterFunctionSelectorHot)
        Me.Controls.Add(Me._carsys)
        Me.Controls.Add(Me.DaldatorTrackBarDoubleControl1)
        Me.Controls.Add(Me.Button_SwitchContactCldHys)
        Me.Controls.Add(Me.Button_SwitchContactCld)
        Me.Controls.Add(Me.Button_RangeMin)
        Me.Controls.Add(Me.Button_SwitchContactHot)
        Me.Controls.Add(Me.Button_RangeMax)
        Me.Name = "DeviceParameterDisplayWithThresholdsTrackBarDoubleControl"
        Me.Size = New System.Drawing.Size(197, 464)
        CType(Me._carsys, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DaldatorTrackBarDoubleControl1 As DALDATORTrackBarDoubleControl
    Public WithEvents Button_SwitchContactHot As System.Windows.Forms.Button
    Public WithEvents Button_RangeMax As System.Windows.Forms.Button
    Public WithEvents Button_RangeMin As System.Windows.Forms.Button
    Public WithEvents Button_SwitchContactCld As System.Windows.Forms.Button
    Friend WithEvents DeviceParameterFunctionSelectorHot As DeviceParameterFunctionSelector
    Friend WithEvents DeviceParameterFunctionSelectorCld As DeviceParameterFunctionSelector
    Public WithEvents Button_SwitchContactCldHys As System.Windows.Forms.Button
    Public WithEvents Button_SwitchContactHotHys As System.Windows.Forms.Button

    Friend WithEvents _carsys As DALDATOR.Core.Obsolete.Classes._DaldatorCarSystemControl
End Class
End Namespace
