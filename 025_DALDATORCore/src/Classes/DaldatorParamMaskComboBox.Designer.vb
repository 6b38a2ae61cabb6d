Namespace Classes
    Partial Class DaldatorParamMaskComboBox
        Inherits ComboBox

        Private components As System.ComponentModel.IContainer

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Me._common.Dispose()
            MyBase.Dispose(disposing)
        End Sub

    End Class
End Namespace
