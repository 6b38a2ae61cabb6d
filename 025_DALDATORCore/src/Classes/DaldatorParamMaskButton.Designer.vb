Imports DALDATOR.Core.INTERFACEs

Namespace Classes
<Global.System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1726")> _
Partial Class DaldatorParamMaskButton
    Inherits System.Windows.Forms.Button

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'ParamMaskButton
        '
        Me.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
