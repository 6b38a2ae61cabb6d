Imports DALDATOR.Core.Extensions

Namespace Classes
    Partial Public Class UsbInfoScreen

        Friend WithEvents _labelEX_hardware As UsbLabel
        Friend WithEvents _labelEx_deviceDesc As UsbLabel
        Friend WithEvents _labelEx_hwProvider As UsbLabel
        Friend WithEvents _labelEx_id As UsbLabel
        Friend WithEvents _labelEx_param1 As UsbLabel
        Friend WithEvents _labelEx_driver As UsbLabel
        Friend WithEvents _labelEx_inf1 As UsbLabel
        Friend WithEvents _labelEx_inf2 As UsbLabel
        Friend WithEvents _pb_space_hw As usbInfoScreenSeperator
        Friend WithEvents _pb_space_drv As usbInfoScreenSeperator

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)

            For Each ctrl As Control In Me.Controls
                If TypeOf ctrl Is UsbLabel Then
                    With CType(ctrl, UsbLabel)
                        ObjectEx.Dispose(.DataBinder)
                        .DataBinder = Nothing
                    End With
                End If
            Next

            Me._deviceManager = Nothing
            MyBase.Dispose(disposing)
        End Sub

        Private Sub InitializeComponent()
            Me._labelEX_hardware = New UsbLabel
            Me._labelEx_deviceDesc = New UsbLabel
            Me._labelEx_hwProvider = New UsbLabel
            Me._labelEx_id = New UsbLabel
            Me._labelEx_param1 = New UsbLabel
            Me._labelEx_driver = New UsbLabel
            Me._labelEx_inf1 = New UsbLabel
            Me._labelEx_inf2 = New UsbLabel
            Me._pb_space_hw = New usbInfoScreenSeperator
            Me._pb_space_drv = New usbInfoScreenSeperator
            CType(Me._pb_space_hw, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me._pb_space_drv, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            '_labelEX_hardware
            '
            Me._labelEX_hardware.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
            Me._labelEX_hardware.DataBinder = Nothing
            Me._labelEX_hardware.Dock = System.Windows.Forms.DockStyle.Top
            Me._labelEX_hardware.Font = New System.Drawing.Font("Arial Narrow", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me._labelEX_hardware.Is000DegreeTickVisible = True
            Me._labelEX_hardware.Is090DegreeTickVisible = True
            Me._labelEX_hardware.Is270DegreeTickVisible = True
            Me._labelEX_hardware.IsLeftLineVisible = False
            Me._labelEX_hardware.IsTextFramed = True
            Me._labelEX_hardware.IsTickVisible = True
            Me._labelEX_hardware.LeftSpaceOffset = 0
            Me._labelEX_hardware.Location = New System.Drawing.Point(0, 27)
            Me._labelEX_hardware.Margin = New System.Windows.Forms.Padding(0)
            Me._labelEX_hardware.Name = "_labelEX_hardware"
            Me._labelEX_hardware.NullDegreeTickLength = 10
            Me._labelEX_hardware.Padding = New System.Windows.Forms.Padding(3)
            Me._labelEX_hardware.Size = New System.Drawing.Size(332, 24)
            Me._labelEX_hardware.TabIndex = 0
            Me._labelEX_hardware.Text = "Hardware"
            Me._labelEX_hardware.TextPaddingBottom = 0
            Me._labelEX_hardware.TextPaddingTop = 3
            Me._labelEX_hardware.Title = Nothing
            Me._labelEX_hardware.TitleRequiredSpaceCount = 0
            '
            '_labelEx_deviceDesc
            '
            Me._labelEx_deviceDesc.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
            Me._labelEx_deviceDesc.DataBinder = Nothing
            Me._labelEx_deviceDesc.Dock = System.Windows.Forms.DockStyle.Top
            Me._labelEx_deviceDesc.Font = New System.Drawing.Font("Arial Narrow", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me._labelEx_deviceDesc.Is000DegreeTickVisible = False
            Me._labelEx_deviceDesc.Is090DegreeTickVisible = False
            Me._labelEx_deviceDesc.Is270DegreeTickVisible = False
            Me._labelEx_deviceDesc.IsLeftLineVisible = False
            Me._labelEx_deviceDesc.IsTextFramed = True
            Me._labelEx_deviceDesc.IsTickVisible = False
            Me._labelEx_deviceDesc.LeftSpaceOffset = 0
            Me._labelEx_deviceDesc.Location = New System.Drawing.Point(0, 0)
            Me._labelEx_deviceDesc.Name = "_labelEx_deviceDesc"
            Me._labelEx_deviceDesc.NullDegreeTickLength = 10
            Me._labelEx_deviceDesc.Padding = New System.Windows.Forms.Padding(3)
            Me._labelEx_deviceDesc.Size = New System.Drawing.Size(332, 21)
            Me._labelEx_deviceDesc.TabIndex = 0
            Me._labelEx_deviceDesc.Text = "Desc"
            Me._labelEx_deviceDesc.TextPaddingBottom = 0
            Me._labelEx_deviceDesc.TextPaddingTop = 0
            Me._labelEx_deviceDesc.Title = Nothing
            Me._labelEx_deviceDesc.TitleRequiredSpaceCount = 0
            '
            '_labelEx_hwProvider
            '
            Me._labelEx_hwProvider.BackColor = System.Drawing.Color.Transparent
            Me._labelEx_hwProvider.DataBinder = Nothing
            Me._labelEx_hwProvider.Dock = System.Windows.Forms.DockStyle.Top
            Me._labelEx_hwProvider.Font = New System.Drawing.Font("Arial Narrow", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me._labelEx_hwProvider.Is000DegreeTickVisible = True
            Me._labelEx_hwProvider.Is090DegreeTickVisible = True
            Me._labelEx_hwProvider.Is270DegreeTickVisible = True
            Me._labelEx_hwProvider.IsLeftLineVisible = True
            Me._labelEx_hwProvider.IsTextFramed = True
            Me._labelEx_hwProvider.IsTickVisible = True
            Me._labelEx_hwProvider.LeftSpaceOffset = 20
            Me._labelEx_hwProvider.Location = New System.Drawing.Point(0, 51)
            Me._labelEx_hwProvider.Margin = New System.Windows.Forms.Padding(0)
            Me._labelEx_hwProvider.Name = "_labelEx_hwProvider"
            Me._labelEx_hwProvider.NullDegreeTickLength = 10
            Me._labelEx_hwProvider.Padding = New System.Windows.Forms.Padding(3)
            Me._labelEx_hwProvider.Size = New System.Drawing.Size(332, 24)
            Me._labelEx_hwProvider.TabIndex = 2
            Me._labelEx_hwProvider.Text = "hwProvider"
            Me._labelEx_hwProvider.TextPaddingBottom = 0
            Me._labelEx_hwProvider.TextPaddingTop = 3
            Me._labelEx_hwProvider.Title = Nothing
            Me._labelEx_hwProvider.TitleRequiredSpaceCount = 0
            '
            '_labelEx_id
            '
            Me._labelEx_id.BackColor = System.Drawing.Color.Transparent
            Me._labelEx_id.DataBinder = Nothing
            Me._labelEx_id.Dock = System.Windows.Forms.DockStyle.Top
            Me._labelEx_id.Font = New System.Drawing.Font("Arial Narrow", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me._labelEx_id.Is000DegreeTickVisible = True
            Me._labelEx_id.Is090DegreeTickVisible = True
            Me._labelEx_id.Is270DegreeTickVisible = True
            Me._labelEx_id.IsLeftLineVisible = True
            Me._labelEx_id.IsTextFramed = True
            Me._labelEx_id.IsTickVisible = True
            Me._labelEx_id.LeftSpaceOffset = 20
            Me._labelEx_id.Location = New System.Drawing.Point(0, 75)
            Me._labelEx_id.Margin = New System.Windows.Forms.Padding(0)
            Me._labelEx_id.Name = "_labelEx_id"
            Me._labelEx_id.NullDegreeTickLength = 10
            Me._labelEx_id.Padding = New System.Windows.Forms.Padding(3)
            Me._labelEx_id.Size = New System.Drawing.Size(332, 24)
            Me._labelEx_id.TabIndex = 3
            Me._labelEx_id.Text = "ID"
            Me._labelEx_id.TextPaddingBottom = 0
            Me._labelEx_id.TextPaddingTop = 3
            Me._labelEx_id.Title = Nothing
            Me._labelEx_id.TitleRequiredSpaceCount = 0
            '
            '_labelEx_param1
            '
            Me._labelEx_param1.BackColor = System.Drawing.Color.Transparent
            Me._labelEx_param1.DataBinder = Nothing
            Me._labelEx_param1.Dock = System.Windows.Forms.DockStyle.Top
            Me._labelEx_param1.Font = New System.Drawing.Font("Arial Narrow", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me._labelEx_param1.Is000DegreeTickVisible = True
            Me._labelEx_param1.Is090DegreeTickVisible = True
            Me._labelEx_param1.Is270DegreeTickVisible = False
            Me._labelEx_param1.IsLeftLineVisible = True
            Me._labelEx_param1.IsTextFramed = True
            Me._labelEx_param1.IsTickVisible = True
            Me._labelEx_param1.LeftSpaceOffset = 20
            Me._labelEx_param1.Location = New System.Drawing.Point(0, 99)
            Me._labelEx_param1.Margin = New System.Windows.Forms.Padding(0)
            Me._labelEx_param1.Name = "_labelEx_param1"
            Me._labelEx_param1.NullDegreeTickLength = 10
            Me._labelEx_param1.Padding = New System.Windows.Forms.Padding(3)
            Me._labelEx_param1.Size = New System.Drawing.Size(332, 24)
            Me._labelEx_param1.TabIndex = 9
            Me._labelEx_param1.Text = "param1"
            Me._labelEx_param1.TextPaddingBottom = 0
            Me._labelEx_param1.TextPaddingTop = 3
            Me._labelEx_param1.Title = Nothing
            Me._labelEx_param1.TitleRequiredSpaceCount = 0
            '
            '_labelEx_driver
            '
            Me._labelEx_driver.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
            Me._labelEx_driver.DataBinder = Nothing
            Me._labelEx_driver.Dock = System.Windows.Forms.DockStyle.Top
            Me._labelEx_driver.Font = New System.Drawing.Font("Arial Narrow", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me._labelEx_driver.Is000DegreeTickVisible = True
            Me._labelEx_driver.Is090DegreeTickVisible = True
            Me._labelEx_driver.Is270DegreeTickVisible = False
            Me._labelEx_driver.IsLeftLineVisible = False
            Me._labelEx_driver.IsTextFramed = True
            Me._labelEx_driver.IsTickVisible = True
            Me._labelEx_driver.LeftSpaceOffset = 0
            Me._labelEx_driver.Location = New System.Drawing.Point(0, 129)
            Me._labelEx_driver.Name = "_labelEx_driver"
            Me._labelEx_driver.NullDegreeTickLength = 10
            Me._labelEx_driver.Padding = New System.Windows.Forms.Padding(3)
            Me._labelEx_driver.Size = New System.Drawing.Size(332, 24)
            Me._labelEx_driver.TabIndex = 1
            Me._labelEx_driver.Text = "Installed driver(s)"
            Me._labelEx_driver.TextPaddingBottom = 0
            Me._labelEx_driver.TextPaddingTop = 3
            Me._labelEx_driver.Title = Nothing
            Me._labelEx_driver.TitleRequiredSpaceCount = 0
            '
            '_labelEx_inf1
            '
            Me._labelEx_inf1.BackColor = System.Drawing.Color.Transparent
            Me._labelEx_inf1.Cursor = System.Windows.Forms.Cursors.Hand
            Me._labelEx_inf1.DataBinder = Nothing
            Me._labelEx_inf1.Dock = System.Windows.Forms.DockStyle.Top
            Me._labelEx_inf1.Font = New System.Drawing.Font("Arial Narrow", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me._labelEx_inf1.ForeColor = System.Drawing.Color.Blue
            Me._labelEx_inf1.Is000DegreeTickVisible = True
            Me._labelEx_inf1.Is090DegreeTickVisible = True
            Me._labelEx_inf1.Is270DegreeTickVisible = True
            Me._labelEx_inf1.IsLeftLineVisible = False
            Me._labelEx_inf1.IsTextFramed = True
            Me._labelEx_inf1.IsTickVisible = True
            Me._labelEx_inf1.LeftSpaceOffset = 20
            Me._labelEx_inf1.Location = New System.Drawing.Point(0, 153)
            Me._labelEx_inf1.Margin = New System.Windows.Forms.Padding(0)
            Me._labelEx_inf1.Name = "_labelEx_inf1"
            Me._labelEx_inf1.NullDegreeTickLength = 10
            Me._labelEx_inf1.Padding = New System.Windows.Forms.Padding(3)
            Me._labelEx_inf1.Size = New System.Drawing.Size(332, 24)
            Me._labelEx_inf1.TabIndex = 10
            Me._labelEx_inf1.Text = "inf1"
            Me._labelEx_inf1.TextPaddingBottom = 0
            Me._labelEx_inf1.TextPaddingTop = 3
            Me._labelEx_inf1.Title = Nothing
            Me._labelEx_inf1.TitleRequiredSpaceCount = 0
            '
            '_labelEx_inf2
            '
            Me._labelEx_inf2.BackColor = System.Drawing.Color.Transparent
            Me._labelEx_inf2.Cursor = System.Windows.Forms.Cursors.Hand
            Me._labelEx_inf2.DataBinder = Nothing
            Me._labelEx_inf2.Dock = System.Windows.Forms.DockStyle.Top
            Me._labelEx_inf2.Font = New System.Drawing.Font("Arial Narrow", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me._labelEx_inf2.ForeColor = System.Drawing.Color.Blue
            Me._labelEx_inf2.Is000DegreeTickVisible = True
            Me._labelEx_inf2.Is090DegreeTickVisible = True
            Me._labelEx_inf2.Is270DegreeTickVisible = False
            Me._labelEx_inf2.IsLeftLineVisible = False
            Me._labelEx_inf2.IsTextFramed = True
            Me._labelEx_inf2.IsTickVisible = True
            Me._labelEx_inf2.LeftSpaceOffset = 20
            Me._labelEx_inf2.Location = New System.Drawing.Point(0, 177)
            Me._labelEx_inf2.Margin = New System.Windows.Forms.Padding(0)
            Me._labelEx_inf2.Name = "_labelEx_inf2"
            Me._labelEx_inf2.NullDegreeTickLength = 10
            Me._labelEx_inf2.Padding = New System.Windows.Forms.Padding(3)
            Me._labelEx_inf2.Size = New System.Drawing.Size(332, 24)
            Me._labelEx_inf2.TabIndex = 11
            Me._labelEx_inf2.Text = "inf2"
            Me._labelEx_inf2.TextPaddingBottom = 0
            Me._labelEx_inf2.TextPaddingTop = 3
            Me._labelEx_inf2.Title = Nothing
            Me._labelEx_inf2.TitleRequiredSpaceCount = 0
            '
            '_pb_space_hw
            '
            Me._pb_space_hw.Color = System.Drawing.SystemColors.ControlText
            Me._pb_space_hw.Dock = System.Windows.Forms.DockStyle.Top
            Me._pb_space_hw.Font = New System.Drawing.Font("Arial Narrow", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me._pb_space_hw.ForeColor = System.Drawing.SystemColors.ControlText
            Me._pb_space_hw.Location = New System.Drawing.Point(0, 21)
            Me._pb_space_hw.Name = "_pb_space_hw"
            Me._pb_space_hw.Size = New System.Drawing.Size(332, 6)
            Me._pb_space_hw.TabIndex = 6
            Me._pb_space_hw.TabStop = False
            '
            '_pb_space_drv
            '
            Me._pb_space_drv.Color = System.Drawing.SystemColors.ControlText
            Me._pb_space_drv.Dock = System.Windows.Forms.DockStyle.Top
            Me._pb_space_drv.Font = New System.Drawing.Font("Arial Narrow", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me._pb_space_drv.ForeColor = System.Drawing.SystemColors.ControlText
            Me._pb_space_drv.Location = New System.Drawing.Point(0, 123)
            Me._pb_space_drv.Name = "_pb_space_drv"
            Me._pb_space_drv.Size = New System.Drawing.Size(332, 6)
            Me._pb_space_drv.TabIndex = 6
            Me._pb_space_drv.TabStop = False
            '
            'UsbInfoScreen
            '
            Me.AutoScroll = True
            Me.BackColor = System.Drawing.Color.White
            Me.Controls.Add(Me._labelEx_inf2)
            Me.Controls.Add(Me._labelEx_inf1)
            Me.Controls.Add(Me._labelEx_driver)
            Me.Controls.Add(Me._pb_space_drv)
            Me.Controls.Add(Me._labelEx_param1)
            Me.Controls.Add(Me._labelEx_id)
            Me.Controls.Add(Me._labelEx_hwProvider)
            Me.Controls.Add(Me._labelEX_hardware)
            Me.Controls.Add(Me._pb_space_hw)
            Me.Controls.Add(Me._labelEx_deviceDesc)
            Me.Font = New System.Drawing.Font("Arial Narrow", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Name = "UsbInfoScreen"
            Me.Size = New System.Drawing.Size(332, 266)
            CType(Me._pb_space_hw, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me._pb_space_drv, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)

        End Sub

    End Class
End Namespace
