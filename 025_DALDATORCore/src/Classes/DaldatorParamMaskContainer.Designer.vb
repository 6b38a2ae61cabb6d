Namespace Classes
<Global.System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1726")> _
Partial Class DaldatorParamMaskContainer
    Inherits Global.System.Windows.Forms.UserControl

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Me.HostControl IsNot Nothing Then
            If Me.HostControl.IsDisposed = False Then
                Me.HostControl.Dispose()
            End If
        End If

        Me._device = Nothing
        Me._param = Nothing
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As Global.System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    Private Sub InitializeComponent()
        Me.Label_paramText = New System.Windows.Forms.Label
        Me.Button_accept = New System.Windows.Forms.Button
        Me.Label_paramRange = New System.Windows.Forms.Label
        Me.Label_paramImage = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Label_paramText
        '
        Me.Label_paramText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label_paramText.AutoEllipsis = True
        Me.Label_paramText.BackColor = System.Drawing.SystemColors.Control
        Me.Label_paramText.Location = New System.Drawing.Point(17, 1)
        Me.Label_paramText.Name = "Label_paramText"
        Me.Label_paramText.Size = New System.Drawing.Size(101, 25)
        Me.Label_paramText.TabIndex = 0
        Me.Label_paramText.Text = "paramText"
        Me.Label_paramText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button_accept
        '
        Me.Button_accept.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_accept.Location = New System.Drawing.Point(372, 0)
        Me.Button_accept.Name = "Button_accept"
        Me.Button_accept.Size = New System.Drawing.Size(34, 24)
        Me.Button_accept.TabIndex = 1
        Me.Button_accept.Text = "Ok"
        Me.Button_accept.UseVisualStyleBackColor = True
        '
        'Label_paramRange
        '
        Me.Label_paramRange.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_paramRange.AutoEllipsis = True
        Me.Label_paramRange.BackColor = System.Drawing.SystemColors.Control
        Me.Label_paramRange.Location = New System.Drawing.Point(272, 1)
        Me.Label_paramRange.Name = "Label_paramRange"
        Me.Label_paramRange.Size = New System.Drawing.Size(100, 25)
        Me.Label_paramRange.TabIndex = 2
        Me.Label_paramRange.Text = "9999..9999"
        Me.Label_paramRange.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label_paramImage
        '
        Me.Label_paramImage.AutoEllipsis = True
        Me.Label_paramImage.BackColor = System.Drawing.SystemColors.Control
        Me.Label_paramImage.Location = New System.Drawing.Point(0, 3)
        Me.Label_paramImage.Name = "Label_paramImage"
        Me.Label_paramImage.Size = New System.Drawing.Size(17, 20)
        Me.Label_paramImage.TabIndex = 3
        Me.Label_paramImage.Text = "x"
        Me.Label_paramImage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ParamMaskContainer
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.Label_paramImage)
        Me.Controls.Add(Me.Button_accept)
        Me.Controls.Add(Me.Label_paramRange)
        Me.Controls.Add(Me.Label_paramText)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Name = "ParamMaskContainer"
        Me.Size = New System.Drawing.Size(405, 27)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents Label_paramText As System.Windows.Forms.Label
    Public WithEvents _param As DALDATOR.Core.INTERFACEs.IPARAM
    Public WithEvents _device As DALDATOR.Core.INTERFACEs.IDevice
    Public WithEvents _common As ParamMaskCommon
    Friend WithEvents Button_accept As System.Windows.Forms.Button
    Public WithEvents HostControl As System.Windows.Forms.Control
    Public WithEvents Label_paramImage As System.Windows.Forms.Label
    Public WithEvents Label_paramRange As System.Windows.Forms.Label
End Class
End Namespace
