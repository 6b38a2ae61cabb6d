' Scaling object fixed to the X axis. It passes Axis.X to DaldatorOsiScalingcore and raises the
' language-changed event once at construction so its texts start set.
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.EventArgs

Namespace DALDATOR.Framework.Core.Classes
Public Class DaldatorOsiScalingX
    Inherits DaldatorOsiScalingcore

    Public Sub New()
        MyBase.New(Axis.X)
        PerformLanguageChanged()
    End Sub

    Private Sub Me__LanguageChanged(ByVal sender As Object, ByVal e As EventArgs.LanguageChangedEventArgs) Handles MyBase._LanguageChanged

    End Sub
End Class
End Namespace
