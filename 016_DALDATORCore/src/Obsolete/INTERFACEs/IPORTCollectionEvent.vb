' Declares selection, addition and removal notifications for a port collection. Each comes as a
' delegate, an event and an On method, all taking PORTEventArgs.
Namespace Obsolete.INTERFACEs
    Public Interface IPORTCollectionEvent

        Delegate Sub OnSelectedPORTChangedDelegate(ByVal e As Obsolete.EventArgs.PORTEventArgs)
        ''' <summary>
        ''' Event, delegate and On method share PORTEventArgs, so an On method can pass its argument
        ''' to the event unchanged.
        ''' </summary>
        Event _ESelectedPORTChanged(ByVal sender As Object, ByVal e As Obsolete.EventArgs.PORTEventArgs)
        Sub OnSelectedPORTChanged(ByVal e As Obsolete.EventArgs.PORTEventArgs)

        Delegate Sub OnPORTAddedDelegate(ByVal e As Obsolete.EventArgs.PORTEventArgs)
        Event _EPORTAdded(ByVal sender As Object, ByVal e As Obsolete.EventArgs.PORTEventArgs)
        Sub OnPORTAdded(ByVal e As Obsolete.EventArgs.PORTEventArgs)

        Delegate Sub OnPORTRemovedDelegate(ByVal e As Obsolete.EventArgs.PORTEventArgs)
        Event _EPORTRemoved(ByVal sender As Object, ByVal e As Obsolete.EventArgs.PORTEventArgs)
        Sub OnPORTRemoved(ByVal e As Obsolete.EventArgs.PORTEventArgs)
    End Interface
End Namespace
