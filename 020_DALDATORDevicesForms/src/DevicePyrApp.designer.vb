Namespace DALDATOR.Devices.Forms
Partial Class DevicePyrApp
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub InitializeComponent()
        Dim DevicePyrBackupAutoButton1 As DALDATOR.Devices.Forms.DevicePyrBackupAutoButton
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DevicePyrApp))
        Dim DevicePyrRestoreAutoButton1 As DALDATOR.Devices.Forms.DevicePyrRestoreAutoButton
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.DeviceProgressBarDiscover1 = New DALDATOR.Devices.Forms.DeviceProgressBarDiscover()
        Me.DeviceProgressBarFileLoad1 = New DALDATOR.Devices.Forms.DeviceProgressBarFileLoad()
        Me.DeviceListComboBox1 = New DALDATOR.Devices.Forms.DeviceListComboBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.DeviceButtonCancelDiscover1 = New DALDATOR.Devices.Forms.DeviceButtonCancelDiscover()
        Me.DeviceButtonRunDiscover1 = New DALDATOR.Devices.Forms.DeviceButtonRunDiscover()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.DevicePyrPrintBackupAutoButton1 = New DALDATOR.Devices.Forms.DevicePyrPrintBackupAutoButton()
        Me.DevicePyrDeleteBackupAutoButton1 = New DALDATOR.Devices.Forms.DevicePyrDeleteBackupAutoButton()
        DevicePyrBackupAutoButton1 = New DALDATOR.Devices.Forms.DevicePyrBackupAutoButton()
        DevicePyrRestoreAutoButton1 = New DALDATOR.Devices.Forms.DevicePyrRestoreAutoButton()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'DevicePyrBackupAutoButton1
        '
        DevicePyrBackupAutoButton1.AllowDrop = True
        DevicePyrBackupAutoButton1.AutoEllipsis = True
        DevicePyrBackupAutoButton1.bShowDialog = False
        DevicePyrBackupAutoButton1.Cursor = System.Windows.Forms.Cursors.Hand
        DevicePyrBackupAutoButton1.Dock = System.Windows.Forms.DockStyle.Fill
        DevicePyrBackupAutoButton1.Image = CType(resources.GetObject("DevicePyrBackupAutoButton1.Image"), System.Drawing.Image)
        DevicePyrBackupAutoButton1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        DevicePyrBackupAutoButton1.Location = New System.Drawing.Point(0, 3)
        DevicePyrBackupAutoButton1.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
        DevicePyrBackupAutoButton1.Name = "DevicePyrBackupAutoButton1"
        DevicePyrBackupAutoButton1.PresentedObject = Nothing
        DevicePyrBackupAutoButton1.Size = New System.Drawing.Size(138, 148)
        DevicePyrBackupAutoButton1.TabIndex = 0
        DevicePyrBackupAutoButton1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        DevicePyrBackupAutoButton1.UseVisualStyleBackColor = True
        AddHandler DevicePyrBackupAutoButton1.Click, AddressOf Me.Focus_Click
        '
        'DevicePyrRestoreAutoButton1
        '
        DevicePyrRestoreAutoButton1.AllowDrop = True
        DevicePyrRestoreAutoButton1.AutoEllipsis = True
        DevicePyrRestoreAutoButton1.bShowDialog = False
        DevicePyrRestoreAutoButton1.Cursor = System.Windows.Forms.Cursors.Hand
        DevicePyrRestoreAutoButton1.Dock = System.Windows.Forms.DockStyle.Fill
        DevicePyrRestoreAutoButton1.Image = CType(resources.GetObject("DevicePyrRestoreAutoButton1.Image"), System.Drawing.Image)
        DevicePyrRestoreAutoButton1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        DevicePyrRestoreAutoButton1.Location = New System.Drawing.Point(141, 3)
        DevicePyrRestoreAutoButton1.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
        DevicePyrRestoreAutoButton1.Name = "DevicePyrRestoreAutoButton1"
        DevicePyrRestoreAutoButton1.PresentedObject = Nothing
        DevicePyrRestoreAutoButton1.Size = New System.Drawing.Size(138, 148)
        DevicePyrRestoreAutoButton1.TabIndex = 1
        DevicePyrRestoreAutoButton1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        DevicePyrRestoreAutoButton1.UseVisualStyleBackColor = True
        AddHandler DevicePyrRestoreAutoButton1.Click, AddressOf Me.Focus_Click
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 1
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.StatusStrip1, 0, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.TableLayoutPanel2, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.TableLayoutPanel1, 0, 1)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel3.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 3
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 63.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 33.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(567, 250)
        Me.TableLayoutPanel3.TabIndex = 15
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StatusStrip1.Location = New System.Drawing.Point(1, 218)
        Me.StatusStrip1.Margin = New System.Windows.Forms.Padding(1)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(565, 31)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 16
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 74.75083!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.24917!))
        Me.TableLayoutPanel2.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Panel2, 1, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(567, 63)
        Me.TableLayoutPanel2.TabIndex = 13
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Wheat
        Me.Panel1.Controls.Add(Me.DeviceProgressBarDiscover1)
        Me.Panel1.Controls.Add(Me.DeviceProgressBarFileLoad1)
        Me.Panel1.Controls.Add(Me.DeviceListComboBox1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(0, 0, 4, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(419, 63)
        Me.Panel1.TabIndex = 0
        '
        'DeviceProgressBarDiscover1
        '
        Me.DeviceProgressBarDiscover1.AllowDrop = True
        Me.DeviceProgressBarDiscover1.Location = New System.Drawing.Point(9, 20)
        Me.DeviceProgressBarDiscover1.Name = "DeviceProgressBarDiscover1"
        Me.DeviceProgressBarDiscover1.PresentedObject = Nothing
        Me.DeviceProgressBarDiscover1.ShowText = True
        Me.DeviceProgressBarDiscover1.Size = New System.Drawing.Size(229, 29)
        Me.DeviceProgressBarDiscover1.TabIndex = 5
        '
        'DeviceProgressBarFileLoad1
        '
        Me.DeviceProgressBarFileLoad1.Location = New System.Drawing.Point(35, 17)
        Me.DeviceProgressBarFileLoad1.Minimum = 1
        Me.DeviceProgressBarFileLoad1.Name = "DeviceProgressBarFileLoad1"
        Me.DeviceProgressBarFileLoad1.Size = New System.Drawing.Size(229, 29)
        Me.DeviceProgressBarFileLoad1.TabIndex = 6
        Me.DeviceProgressBarFileLoad1.Value = 1
        Me.DeviceProgressBarFileLoad1.Visible = False
        '
        'DeviceListComboBox1
        '
        Me.DeviceListComboBox1.AllowDrop = True
        Me.DeviceListComboBox1.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.DeviceListComboBox1.DropDownHeight = 500
        Me.DeviceListComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DeviceListComboBox1.FormattingEnabled = True
        Me.DeviceListComboBox1.IntegralHeight = False
        Me.DeviceListComboBox1.ItemHeight = 20
        Me.DeviceListComboBox1.Location = New System.Drawing.Point(0, 0)
        Me.DeviceListComboBox1.Name = "DeviceListComboBox1"
        Me.DeviceListComboBox1.PresentedObject = Nothing
        Me.DeviceListComboBox1.Size = New System.Drawing.Size(229, 26)
        Me.DeviceListComboBox1.TabIndex = 4
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.DeviceButtonCancelDiscover1)
        Me.Panel2.Controls.Add(Me.DeviceButtonRunDiscover1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(423, 0)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(144, 63)
        Me.Panel2.TabIndex = 1
        '
        'DeviceButtonCancelDiscover1
        '
        Me.DeviceButtonCancelDiscover1.AllowDrop = True
        Me.DeviceButtonCancelDiscover1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.DeviceButtonCancelDiscover1.Dock = System.Windows.Forms.DockStyle.Right
        Me.DeviceButtonCancelDiscover1.Image = CType(resources.GetObject("DeviceButtonCancelDiscover1.Image"), System.Drawing.Image)
        Me.DeviceButtonCancelDiscover1.Location = New System.Drawing.Point(67, 0)
        Me.DeviceButtonCancelDiscover1.Name = "DeviceButtonCancelDiscover1"
        Me.DeviceButtonCancelDiscover1.PresentedObject = Nothing
        Me.DeviceButtonCancelDiscover1.Size = New System.Drawing.Size(77, 63)
        Me.DeviceButtonCancelDiscover1.TabIndex = 1
        Me.DeviceButtonCancelDiscover1.Text = "CANCEL"
        Me.DeviceButtonCancelDiscover1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.DeviceButtonCancelDiscover1.UseVisualStyleBackColor = True
        '
        'DeviceButtonRunDiscover1
        '
        Me.DeviceButtonRunDiscover1.AllowDrop = True
        Me.DeviceButtonRunDiscover1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.DeviceButtonRunDiscover1.Dock = System.Windows.Forms.DockStyle.Left
        Me.DeviceButtonRunDiscover1.Image = CType(resources.GetObject("DeviceButtonRunDiscover1.Image"), System.Drawing.Image)
        Me.DeviceButtonRunDiscover1.Location = New System.Drawing.Point(0, 0)
        Me.DeviceButtonRunDiscover1.Name = "DeviceButtonRunDiscover1"
        Me.DeviceButtonRunDiscover1.PresentedObject = Nothing
        Me.DeviceButtonRunDiscover1.Size = New System.Drawing.Size(64, 63)
        Me.DeviceButtonRunDiscover1.TabIndex = 0
        Me.DeviceButtonRunDiscover1.Text = "DISCOVER"
        Me.DeviceButtonRunDiscover1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.DeviceButtonRunDiscover1.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.00062!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.00062!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.00062!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 24.99813!))
        Me.TableLayoutPanel1.Controls.Add(Me.DevicePyrPrintBackupAutoButton1, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(DevicePyrBackupAutoButton1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(DevicePyrRestoreAutoButton1, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.DevicePyrDeleteBackupAutoButton1, 3, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 63)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(567, 154)
        Me.TableLayoutPanel1.TabIndex = 12
        '
        'DevicePyrPrintBackupAutoButton1
        '
        Me.DevicePyrPrintBackupAutoButton1.AllowDrop = True
        Me.DevicePyrPrintBackupAutoButton1.AutoEllipsis = True
        Me.DevicePyrPrintBackupAutoButton1.bShowDialog = False
        Me.DevicePyrPrintBackupAutoButton1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.DevicePyrPrintBackupAutoButton1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DevicePyrPrintBackupAutoButton1.Image = CType(resources.GetObject("DevicePyrPrintBackupAutoButton1.Image"), System.Drawing.Image)
        Me.DevicePyrPrintBackupAutoButton1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.DevicePyrPrintBackupAutoButton1.Location = New System.Drawing.Point(282, 3)
        Me.DevicePyrPrintBackupAutoButton1.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.DevicePyrPrintBackupAutoButton1.Name = "DevicePyrPrintBackupAutoButton1"
        Me.DevicePyrPrintBackupAutoButton1.PresentedObject = Nothing
        Me.DevicePyrPrintBackupAutoButton1.Size = New System.Drawing.Size(138, 148)
        Me.DevicePyrPrintBackupAutoButton1.TabIndex = 2
        Me.DevicePyrPrintBackupAutoButton1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.DevicePyrPrintBackupAutoButton1.UseVisualStyleBackColor = True
        '
        'DevicePyrDeleteBackupAutoButton1
        '
        Me.DevicePyrDeleteBackupAutoButton1.AllowDrop = True
        Me.DevicePyrDeleteBackupAutoButton1.AutoEllipsis = True
        Me.DevicePyrDeleteBackupAutoButton1.bShowDialog = False
        Me.DevicePyrDeleteBackupAutoButton1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.DevicePyrDeleteBackupAutoButton1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DevicePyrDeleteBackupAutoButton1.Image = CType(resources.GetObject("DevicePyrDeleteBackupAutoButton1.Image"), System.Drawing.Image)
        Me.DevicePyrDeleteBackupAutoButton1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.DevicePyrDeleteBackupAutoButton1.Location = New System.Drawing.Point(423, 3)
        Me.DevicePyrDeleteBackupAutoButton1.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.DevicePyrDeleteBackupAutoButton1.Name = "DevicePyrDeleteBackupAutoButton1"
        Me.DevicePyrDeleteBackupAutoButton1.PresentedObject = Nothing
        Me.DevicePyrDeleteBackupAutoButton1.Size = New System.Drawing.Size(144, 148)
        Me.DevicePyrDeleteBackupAutoButton1.TabIndex = 3
        Me.DevicePyrDeleteBackupAutoButton1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.DevicePyrDeleteBackupAutoButton1.UseVisualStyleBackColor = True
        '
        'DevicePyrApp
        '
        Me.Controls.Add(Me.TableLayoutPanel3)
        Me.Name = "DevicePyrApp"
        Me.Size = New System.Drawing.Size(567, 250)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DevicePyrDeleteBackupAutoButton1 As DevicePyrDeleteBackupAutoButton
    Friend WithEvents DevicePyrPrintBackupAutoButton1 As DevicePyrPrintBackupAutoButton
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents DeviceButtonRunDiscover1 As DeviceButtonRunDiscover
    Friend WithEvents DeviceButtonCancelDiscover1 As DeviceButtonCancelDiscover
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents DeviceListComboBox1 As DeviceListComboBox
    Friend WithEvents DeviceProgressBarFileLoad1 As DeviceProgressBarFileLoad
    Friend WithEvents DeviceProgressBarDiscover1 As DeviceProgressBarDiscover
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel

End Class
End Namespace
