' Declares bitmap-available and bitmap-disposed events, each with an On method taking only the
' event args and a delegate whose signature matches that On method.
Imports DALDATOR.Framework.Core.EventArgs

Namespace INTERFACEs
    Public Interface IBitmapExEvent

        Event _EBitmapAvailable(ByVal sender As Object, ByVal e As BitmapAvailableEventArgs)
        Sub OnBitmapAvailable(ByVal e As BitmapAvailableEventArgs)
        Delegate Sub OnBitmapAvailableDelegate(ByVal e As BitmapAvailableEventArgs)

        Event _EBitmapDisposed(ByVal sender As Object, ByVal e As System.EventArgs)
        Sub OnBitmapDisposed(ByVal e As System.EventArgs)
        Delegate Sub OnBitmapDisposedDelegate(ByVal e As System.EventArgs)

    End Interface
End Namespace
