Imports System.Drawing
Imports System.Windows.Forms
Imports DALDATOR.API
Imports DALDATOR.Devices.Forms.Settings
Namespace DALDATOR.Devices.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<ToolboxBitmap(GetType(Form))> _
Partial Public Class DevicePyrForm
    Inherits Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.DevicePyrControl1 = New DALDATOR.Devices.Forms.DevicePyrControl()
        Me.CancelButton1 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'DevicePyrControl1
        '
        Me.DevicePyrControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DevicePyrControl1.Location = New System.Drawing.Point(2, 2)
        Me.DevicePyrControl1.Name = "DevicePyrControl1"
        Me.DevicePyrControl1.PresentedObject = Nothing
        Me.DevicePyrControl1.Size = New System.Drawing.Size(448, 513)
        Me.DevicePyrControl1.TabIndex = 0
        '
        'CancelButton1
        '
        Me.CancelButton1.Location = New System.Drawing.Point(40, 48)
        Me.CancelButton1.Name = "CancelButton1"
        Me.CancelButton1.Size = New System.Drawing.Size(113, 55)
        Me.CancelButton1.TabIndex = 1
        Me.CancelButton1.Text = "Close1"
        Me.CancelButton1.UseVisualStyleBackColor = True
        '
        'DevicePyrForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(452, 517)
        Me.Controls.Add(Me.CancelButton1)
        Me.Controls.Add(Me.DevicePyrControl1)
        Me.MinimizeBox = False
        Me.Name = "DevicePyrForm"
        Me.Padding = New System.Windows.Forms.Padding(2)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "PyrForm"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents DevicePyrControl1 As Global.DALDATOR.Devices.Forms.DevicePyrControl
    Friend WithEvents CancelButton1 As Button
End Class
End Namespace
