Namespace Classes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DALDATORBaseUserControl
    Inherits System.Windows.Forms.UserControl

#Region "Dispose"

    'Das Steuerelement überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Catch ex As Exception
            If Not BaseClassEx Is Nothing AndAlso Not BaseClassEx.IsDisposed Then
                BaseClass.SetError(ex, False)
            Else
                Debug.WriteError(Me, ex.Message)
            End If
        Finally
            Try
                MyBase.Dispose(disposing)
            Catch ex As Exception
                If Not BaseClassEx Is Nothing AndAlso Not BaseClassEx.IsDisposed Then
                    BaseClass.SetError(ex, False)
                Else
                    Debug.WriteError(Me, ex.Message)
                End If
            End Try
        End Try
    End Sub

#End Region


#Region "Designer Generated"

    'Wird von Windows Form Designer benötigt.
    Private components As System.ComponentModel.IContainer
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'DALDATORBaseUserControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(411, 368)
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
End Namespace
