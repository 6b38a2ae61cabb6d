<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class DALDATORPalettesControl
    Inherits DALDATORBaseUserControl

#Region " DALDATOR DESIGNER CODE "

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
    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.PictureBoxEx1 = New DALDATOR.Core.Classes.PictureBoxEx()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Button_User3ColorPaletteConfig = New System.Windows.Forms.Button()
        CType(Me.PictureBoxEx1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ComboBox1
        '
        Me.ComboBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ComboBox1.DropDownHeight = 150
        Me.ComboBox1.DropDownWidth = 90
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.IntegralHeight = False
        Me.ComboBox1.Location = New System.Drawing.Point(2, 2)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(75, 21)
        Me.ComboBox1.TabIndex = 0
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.CheckBox1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CheckBox1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox1.Location = New System.Drawing.Point(2, 23)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(43, 18)
        Me.CheckBox1.TabIndex = 1
        Me.CheckBox1.Text = "INV"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'PictureBoxEx1
        '
        Me.PictureBoxEx1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBoxEx1.Location = New System.Drawing.Point(2, 40)
        Me.PictureBoxEx1.Name = "PictureBoxEx1"
        Me.PictureBoxEx1.Size = New System.Drawing.Size(21, 116)
        Me.PictureBoxEx1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBoxEx1.TabIndex = 2
        Me.PictureBoxEx1.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.Controls.Add(Me.Button_User3ColorPaletteConfig)
        Me.Panel1.Controls.Add(Me.PictureBoxEx1)
        Me.Panel1.Controls.Add(Me.ComboBox1)
        Me.Panel1.Controls.Add(Me.CheckBox1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(1, 1)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(101, 162)
        Me.Panel1.TabIndex = 3
        '
        'Button_User3ColorPaletteConfig
        '
        Me.Button_User3ColorPaletteConfig.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_User3ColorPaletteConfig.Location = New System.Drawing.Point(77, 1)
        Me.Button_User3ColorPaletteConfig.Name = "Button_User3ColorPaletteConfig"
        Me.Button_User3ColorPaletteConfig.Size = New System.Drawing.Size(25, 23)
        Me.Button_User3ColorPaletteConfig.TabIndex = 3
        Me.Button_User3ColorPaletteConfig.UseVisualStyleBackColor = True
        '
        'DALDATORPalettesControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel1)
        Me.Name = "DALDATORPalettesControl"
        Me.Padding = New System.Windows.Forms.Padding(1)
        Me.Size = New System.Drawing.Size(103, 164)
        CType(Me.PictureBoxEx1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents PictureBoxEx1 As PictureBoxEx
    Public WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Public WithEvents Panel1 As System.Windows.Forms.Panel
    Public WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Public WithEvents Button_User3ColorPaletteConfig As System.Windows.Forms.Button
#End Region

End Class
