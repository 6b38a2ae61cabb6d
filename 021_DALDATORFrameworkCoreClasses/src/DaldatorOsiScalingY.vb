' Scaling object fixed to the Y axis. It passes Axis.Y to DaldatorOsiScalingcore and raises the
' language-changed event once at construction so its texts start set.
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.EventArgs

Namespace DALDATOR.Framework.Core.Classes
Public Class DaldatorOsiScalingY
    Inherits DaldatorOsiScalingcore
    Public Sub New()
        MyBase.New(Axis.Y)
        PerformLanguageChanged()
    End Sub

    Private Sub Me__LanguageChanged(ByVal sender As Object, ByVal e As EventArgs.LanguageChangedEventArgs) Handles MyBase._LanguageChanged

    End Sub

End Class
End Namespace
