Namespace Classes
Partial Class DiscoverTreeView
    Inherits System.Windows.Forms.TreeView

    'Required by the Control Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Component Designer
    ' It can be modified using the Component Designer.  Do not modify it
    ' using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents _deviceManager As INTERFACEs.IDeviceManager
    Friend WithEvents _discoverAsyncProgress As DiscoverAsyncProgress
    Friend WithEvents _measurement As INTERFACEs.IPointStreamMeasurement
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents _menu_ExpandAll As System.Windows.Forms.ToolStripMenuItem
End Class
End Namespace
