' Pairs an _EError event with an OnError method and a delegate of the same signature, so OnError
' can also be called through that delegate.
Imports System

Namespace INTERFACEs

    Public Interface IErrorEvents

#Region "Events"

        Event _EError(ByVal sender As Object, ByVal e As EventArgs.ErrorEventArgs)

#End Region

#Region "Löst einen Fehler aus"

        ' Löst einen Fehler aus
        Delegate Sub OnErrorDelegate(ByVal e As EventArgs.ErrorEventArgs)

        Sub OnError(ByVal e As EventArgs.ErrorEventArgs)

#End Region

    End Interface

End Namespace
