' Declares four UI event hooks, each made of an event, an On method and a delegate matching that
' method. The three element events pass the sender through both the On method and its delegate.
' They use EventBeginEventArgs at the start, a plain Object in the middle and System.EventArgs at
' the end. GuiUpdating passes only GuiUpdatingEventArgs to its On method and delegate.
Imports DALDATOR.Framework.Core.EventArgs

Namespace INTERFACEs
    Public Interface IBaseUIEvent

        Event _EElementEventBegin(ByVal sender As Object, ByVal e As EventBeginEventArgs)
        Sub OnElementEventBegin(ByVal sender As Object, ByVal e As EventBeginEventArgs)
        Delegate Sub OnElementEventBeginDelegate(ByVal sender As Object, ByVal e As EventBeginEventArgs)

        Event _EElementEvent(ByVal sender As Object, ByVal e As Object)
        Sub OnElementEvent(ByVal sender As Object, ByVal e As Object)
        Delegate Sub OnElementEventDelegate(ByVal sender As Object, ByVal e As Object)

        Event _EElementEventEnd(ByVal sender As Object, ByVal e As System.EventArgs)
        Sub OnElementEventEnd(ByVal sender As Object, ByVal e As System.EventArgs)
        Delegate Sub OnElementEventEndDelegate(ByVal sender As Object, ByVal e As System.EventArgs)

        Event _EGuiUpdating(ByVal sender As Object, ByVal e As GuiUpdatingEventArgs)
        Sub OnGuiUpdating(ByVal e As GuiUpdatingEventArgs)
        Delegate Sub OnGuiUpdatingDelegate(ByVal e As GuiUpdatingEventArgs)

    End Interface

End Namespace
