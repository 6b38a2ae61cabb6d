' Declares frame-available and disposed notifications. Each is an event, a matching delegate and
' an On method, all taking FrameBufferEventArgs.
Option Explicit On
Option Infer On

Imports DALDATOR.Framework.Core.EventArgs

Namespace INTERFACEs
Public Interface IFrameBufferEvents

    '*******************************************************************************
    ' Events
    '*******************************************************************************
    Event _EFrameAvailable(sender As Object,e As FrameBufferEventArgs)         'GUI
    ''' <summary>
    ''' Has no sender parameter, so it matches OnFrameAvailable rather than the event.
    ''' </summary>
    Delegate Sub OnFrameAvailableDelegate(e As FrameBufferEventArgs)
    Sub OnFrameAvailable(e As FrameBufferEventArgs)                           'GUI

    '----------------------------------------------------
    Event _EDisposed(sender As Object, e As FrameBufferEventArgs)

    ''' <summary>
    ''' Likewise matches OnDisposed's single parameter, not the event's two.
    ''' </summary>
    Delegate Sub OnDisposedDelegate(e As FrameBufferEventArgs)
    Sub OnDisposed(e As FrameBufferEventArgs)

End Interface
End Namespace
