' Declares the UI event contract in one repeated pattern: each event comes with an On method and a
' nested delegate whose parameters match that method exactly. Because of that match, AddressOf the
' method can be wrapped in the delegate and called indirectly.
Imports DALDATOR.Core.EventArgs

Namespace INTERFACEs
    Public Interface IBaseUIEvent

#Region "EventBegin"

        Event _EElementEventBegin(ByVal sender As Object, ByVal e As EventBeginEventArgs)
        Sub OnElementEventBegin(ByVal sender As Object, ByVal e As EventBeginEventArgs)
        Delegate Sub OnElementEventBeginDelegate(ByVal sender As Object, ByVal e As EventBeginEventArgs)

#End Region

#Region "Event"

        Event _EElementEvent(ByVal sender As Object, ByVal e As Object)
        Sub OnElementEvent(ByVal sender As Object, ByVal e As Object)
        Delegate Sub OnElementEventDelegate(ByVal sender As Object, ByVal e As Object)

#End Region

#Region "EventEnd"

        Event _EElementEventEnd(ByVal sender As Object, ByVal e As System.EventArgs)
        Sub OnElementEventEnd(ByVal sender As Object, ByVal e As System.EventArgs)
        Delegate Sub OnElementEventEndDelegate(ByVal sender As Object, ByVal e As System.EventArgs)

#End Region

        ''' <summary>
        ''' Unlike the element events, OnGuiUpdating and its delegate take only the event arguments,
        ''' while the event itself still passes a sender.
        ''' </summary>
        Event _EGuiUpdating(ByVal sender As Object, ByVal e As GuiUpdatingEventArgs)
        Sub OnGuiUpdating(ByVal e As GuiUpdatingEventArgs)
        Delegate Sub OnGuiUpdatingDelegate(ByVal e As GuiUpdatingEventArgs)
    End Interface
End Namespace
