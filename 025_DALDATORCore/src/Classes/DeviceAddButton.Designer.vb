Namespace Classes

    Partial Class DeviceAddButton
        Inherits Button

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            DeviceManager = Nothing
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        Private components As System.ComponentModel.IContainer

        Private Sub InitializeComponent()
            components = New System.ComponentModel.Container()
            ErrorProvider1 = New ErrorProvider(components)
            CType(ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'ErrorProvider1
            '
            CType(ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
            '
            'DeviceAddButton
            '
            Me.ResumeLayout(False)

        End Sub

        Friend WithEvents ErrorProvider1 As ErrorProvider

    End Class

End Namespace
