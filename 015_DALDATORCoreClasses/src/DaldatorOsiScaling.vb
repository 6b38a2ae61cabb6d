' Two scaling controls that differ only in the axis they pass to the shared base, X or Y. Each
' raises a language change once when it is constructed, and each handles that event with an empty
' method.
Imports DALDATOR.Core.Enums

Public Class DaldatorOsiScalingX
    Inherits DaldatorOsiScalingcore

    Public Sub New()
        MyBase.New(Axis.X)
        PerformLanguageChanged()
    End Sub

    Private Sub Me__LanguageChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs) Handles Me._LanguageChanged

    End Sub
End Class

Public Class DaldatorOsiScalingY
    Inherits DaldatorOsiScalingcore

    Public Sub New()
        MyBase.New(Axis.Y)
        PerformLanguageChanged()
    End Sub

    Private Sub Me__LanguageChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs) Handles Me._LanguageChanged

    End Sub
End Class
