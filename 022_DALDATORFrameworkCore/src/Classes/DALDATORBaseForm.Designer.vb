Namespace Classes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class DALDATORBaseForm
    Inherits Form

#Region "Windows FormsCollection & Interface"
    Protected Overrides Sub Dispose(disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Catch ex As Exception
            If BaseClassEx Is Nothing OrElse BaseClassEx.IsDisposed Then : Debug.WriteError(Me, ex.Message) : Else : BaseClass.SetError(ex, False) : End If
        Finally
            Try
                MyBase.Dispose(disposing)
            Catch ex As Exception
                If BaseClassEx Is Nothing OrElse BaseClassEx.IsDisposed Then : Debug.WriteError(Me, ex.Message) : Else : BaseClass.SetError(ex, False) : End If
            End Try
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    <DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'DALDATORBaseForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(411, 368)
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
End Namespace
