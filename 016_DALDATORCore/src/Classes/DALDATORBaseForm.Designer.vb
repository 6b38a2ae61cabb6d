Namespace Classes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DALDATORBaseForm
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Catch ex As Exception
            If BaseClassEx IsNot Nothing AndAlso Not BaseClassEx.IsDisposed Then
                BaseClass.SetError(ex, False)
            Else
                Debug.WriteError(Me, ex.Message)
            End If
        Finally
            Try
                MyBase.Dispose(disposing)
            Catch ex As Exception
                If BaseClassEx IsNot Nothing AndAlso Not BaseClassEx.IsDisposed Then
                    BaseClass.SetError(ex, False)
                Else
                    Debug.WriteError(Me, ex.Message)
                End If
            End Try
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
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
End Class
End Namespace
