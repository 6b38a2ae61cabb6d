Namespace Classes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DeviceControl
    Inherits System.Windows.Forms.UserControl

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)

        If Not Me.DeviceManager Is Nothing Then
            Me.DeviceManager.Dispose()
            Me.DeviceManager = Nothing
        End If
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Panel_parametrierung = New System.Windows.Forms.Panel
        Me.GroupBox_parameterizingControl = New System.Windows.Forms.GroupBox
        Me.GroupBox_discoverControl = New System.Windows.Forms.GroupBox
        Me.GroupBox_measurementControl = New System.Windows.Forms.GroupBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.MeasurementControl1 = New DALDATOR.Core.Classes.MeasurementControl
        Me.DiscoverControl1 = New DALDATOR.Core.Classes.DiscoverControl
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.GroupBox_parameterizingControl.SuspendLayout()
        Me.GroupBox_discoverControl.SuspendLayout()
        Me.GroupBox_measurementControl.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel_parametrierung
        '
        Me.Panel_parametrierung.BackColor = System.Drawing.SystemColors.Control
        Me.Panel_parametrierung.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_parametrierung.Location = New System.Drawing.Point(3, 17)
        Me.Panel_parametrierung.Name = "Panel_parametrierung"
        Me.Panel_parametrierung.Size = New System.Drawing.Size(495, 395)
        Me.Panel_parametrierung.TabIndex = 14
        '
        'GroupBox_parameterizingControl
        '
        Me.GroupBox_parameterizingControl.BackColor = System.Drawing.Color.White
        Me.GroupBox_parameterizingControl.Controls.Add(Me.Label2)
        Me.GroupBox_parameterizingControl.Controls.Add(Me.Panel_parametrierung)
        Me.GroupBox_parameterizingControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox_parameterizingControl.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox_parameterizingControl.Name = "GroupBox_parameterizingControl"
        Me.GroupBox_parameterizingControl.Size = New System.Drawing.Size(501, 415)
        Me.GroupBox_parameterizingControl.TabIndex = 16
        Me.GroupBox_parameterizingControl.TabStop = False
        Me.GroupBox_parameterizingControl.Text = "Parameterizing"
        '
        'GroupBox_discoverControl
        '
        Me.GroupBox_discoverControl.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox_discoverControl.Controls.Add(Me.Label1)
        Me.GroupBox_discoverControl.Controls.Add(Me.DiscoverControl1)
        Me.GroupBox_discoverControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox_discoverControl.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox_discoverControl.Name = "GroupBox_discoverControl"
        Me.GroupBox_discoverControl.Size = New System.Drawing.Size(501, 223)
        Me.GroupBox_discoverControl.TabIndex = 17
        Me.GroupBox_discoverControl.TabStop = False
        Me.GroupBox_discoverControl.Text = "Discover"
        '
        'GroupBox_measurementControl
        '
        Me.GroupBox_measurementControl.Controls.Add(Me.Label3)
        Me.GroupBox_measurementControl.Controls.Add(Me.Panel1)
        Me.GroupBox_measurementControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox_measurementControl.Location = New System.Drawing.Point(506, 0)
        Me.GroupBox_measurementControl.Name = "GroupBox_measurementControl"
        Me.GroupBox_measurementControl.Size = New System.Drawing.Size(600, 642)
        Me.GroupBox_measurementControl.TabIndex = 19
        Me.GroupBox_measurementControl.TabStop = False
        Me.GroupBox_measurementControl.Text = "Measurement"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.MeasurementControl1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 17)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(594, 622)
        Me.Panel1.TabIndex = 15
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Left
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox_discoverControl)
        Me.SplitContainer1.Panel1.Padding = New System.Windows.Forms.Padding(0, 0, 5, 0)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.GroupBox_parameterizingControl)
        Me.SplitContainer1.Panel2.Padding = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.SplitContainer1.Size = New System.Drawing.Size(506, 642)
        Me.SplitContainer1.SplitterDistance = 223
        Me.SplitContainer1.TabIndex = 18
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'MeasurementControl1
        '
        Me.MeasurementControl1.BackColor = System.Drawing.Color.White
        Me.MeasurementControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MeasurementControl1.Location = New System.Drawing.Point(0, 0)
        Me.MeasurementControl1.Name = "MeasurementControl1"
        Me.MeasurementControl1.Size = New System.Drawing.Size(594, 622)
        Me.MeasurementControl1.TabIndex = 15
        '
        'DiscoverControl1
        '
        Me.DiscoverControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DiscoverControl1.Location = New System.Drawing.Point(3, 17)
        Me.DiscoverControl1.Name = "DiscoverControl1"
        Me.DiscoverControl1.Size = New System.Drawing.Size(495, 203)
        Me.DiscoverControl1.TabIndex = 13
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Black
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(8, 1)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(250, 15)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Discover"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Black
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(8, 1)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(250, 15)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Parameterizing"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Black
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(6, 1)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(250, 15)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "Measurement"
        '
        'DeviceControl
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.GroupBox_measurementControl)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "DeviceControl"
        Me.Size = New System.Drawing.Size(1106, 642)
        Me.GroupBox_parameterizingControl.ResumeLayout(False)
        Me.GroupBox_discoverControl.ResumeLayout(False)
        Me.GroupBox_measurementControl.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel_parametrierung As System.Windows.Forms.Panel
    Public WithEvents DiscoverControl1 As DALDATOR.Core.Classes.DiscoverControl
    Public WithEvents MeasurementControl1 As DALDATOR.Core.Classes.MeasurementControl
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents GroupBox_discoverControl As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox_parameterizingControl As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox_measurementControl As System.Windows.Forms.GroupBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider

End Class
End Namespace
