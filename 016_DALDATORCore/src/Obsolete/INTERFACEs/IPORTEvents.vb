' Declares the lifecycle notifications of an obsolete port: opening, opened, closing, closed,
' disposing, disposed, lost and error received. They sit alongside the IErrorEvents members
' inherited above. Each notification comes as a delegate, an event and an On method, with an -ing
' and an -ed pair around open, close and dispose.
Namespace Obsolete.INTERFACEs
    Public Interface IPORTEvents
        Inherits DALDATOR.Core.INTERFACEs.IErrorEvents

        Delegate Sub OnPORTOpeningDelegate(ByVal e As Obsolete.EventArgs.PORTEventArgs)
        Event _EPORTOpening(ByVal sender As Object, ByVal e As Obsolete.EventArgs.PORTEventArgs)
        Sub OnPORTOpening(ByVal e As Obsolete.EventArgs.PORTEventArgs)

        Delegate Sub OnPORTOpenedDelegate(ByVal e As Obsolete.EventArgs.PORTEventArgs)
        Event _EPORTOpened(ByVal sender As Object, ByVal e As Obsolete.EventArgs.PORTEventArgs)
        Sub OnPORTOpened(ByVal e As Obsolete.EventArgs.PORTEventArgs)

        Delegate Sub OnPORTClosingDelegate(ByVal e As Obsolete.EventArgs.PORTEventArgs)
        Event _EPORTClosing(ByVal sender As Object, ByVal e As Obsolete.EventArgs.PORTEventArgs)
        Sub OnPORTClosing(ByVal e As Obsolete.EventArgs.PORTEventArgs)

        Delegate Sub OnPORTClosedDelegate(ByVal e As Obsolete.EventArgs.PORTEventArgs)
        Event _EPORTClosed(ByVal sender As Object, ByVal e As Obsolete.EventArgs.PORTEventArgs)
        Sub OnPORTClosed(ByVal e As Obsolete.EventArgs.PORTEventArgs)

        Delegate Sub OnPORTDisposingDelegate(ByVal e As Obsolete.EventArgs.PORTEventArgs)
        Event _EPORTDisposing(ByVal sender As Object, ByVal e As Obsolete.EventArgs.PORTEventArgs)
        Sub OnPORTDisposing(ByVal e As Obsolete.EventArgs.PORTEventArgs)

        Delegate Sub OnPORTDisposedDelegate(ByVal e As Obsolete.EventArgs.PORTEventArgs)
        Event _EPORTDisposed(ByVal sender As Object, ByVal e As Obsolete.EventArgs.PORTEventArgs)
        ''' <summary>
        ''' OnPORTDisposed takes a plain System.EventArgs, whereas _EPORTDisposed and its delegate
        ''' carry PORTEventArgs. It is the only On method in this interface whose argument type
        ''' differs from its event's.
        ''' </summary>
        Sub OnPORTDisposed(ByVal e As System.EventArgs)

        Delegate Sub OnPORTLostDelegate(ByVal e As Obsolete.EventArgs.PORTEventArgs)
        Event _EPORTLost(ByVal sender As Object, ByVal e As Obsolete.EventArgs.PORTEventArgs)
        Sub OnPORTLost(ByVal e As Obsolete.EventArgs.PORTEventArgs)

        ''' <summary>
        ''' Error-received notifications travel as PORTEventArgs, separate from the error events
        ''' inherited from IErrorEvents.
        ''' </summary>
        Delegate Sub OnErrorRecieviedDelegate(ByVal e As Obsolete.EventArgs.PORTEventArgs)
        Event _EErrorRecievied(ByVal sender As Object, ByVal e As Obsolete.EventArgs.PORTEventArgs)
        Sub OnErrorRecievied(ByVal e As Obsolete.EventArgs.PORTEventArgs)

    End Interface
End Namespace
