' Declares a frame-available event and a disposed event, both using FrameBufferEventArgs. Each
' event is paired with an On method and a delegate of identical signature, so either On method can
' be called through its delegate.
Imports System
Imports DALDATOR.Core.EventArgs

Namespace INTERFACEs

    Public Interface IFrameBufferEvents

#Region "Events"

        Event _EFrameAvailable(ByVal sender As Object, ByVal e As FrameBufferEventArgs)
        Event _EDisposed(ByVal sender As Object, ByVal e As FrameBufferEventArgs)

#End Region

#Region "Löst ein Ereinis beim aktualisieren eines Framebuffers aus"

        Delegate Sub OnFrameAvailableDelegate(ByVal e As FrameBufferEventArgs)

        Sub OnFrameAvailable(ByVal e As FrameBufferEventArgs)

        Delegate Sub OnDisposedDelegate(ByVal e As FrameBufferEventArgs)

        Sub OnDisposed(ByVal e As FrameBufferEventArgs)

#End Region

    End Interface

End Namespace
