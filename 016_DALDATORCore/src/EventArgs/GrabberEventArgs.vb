' Event data for grabber events. GrabberFoundEventArgs inherits CancelEventArgs, so a handler can
' set Cancel for the raiser to read. The live-video begin and end arguments share one stored
' grabber, and the end type adds only its name.
Imports System.ComponentModel

Namespace EventArgs
<DebuggerNonUserCode()> _
Public Class GrabberFoundEventArgs
    Inherits CancelEventArgs

    Public ReadOnly Grabber As DALDATOR.Core.INTERFACEs.IGrabber

    Public Sub New(vGrabber As DALDATOR.Core.INTERFACEs.IGrabber)
        Me.Grabber = vGrabber
    End Sub

End Class

Public Class LiveVideoBeginEventArgs
    Inherits System.EventArgs

    Private _vIGrabber As DALDATOR.Core.INTERFACEs.IGrabber

    Public Sub New(vIGrabber As DALDATOR.Core.INTERFACEs.IGrabber)
        _vIGrabber = vIGrabber
    End Sub

    Public ReadOnly Property IGrabber As DALDATOR.Core.INTERFACEs.IGrabber
        Get
            Return _vIGrabber
        End Get
    End Property
End Class

Public Class LiveVideoEndEventArgs
    Inherits LiveVideoBeginEventArgs

    Public Sub New(vIGrabber As DALDATOR.Core.INTERFACEs.IGrabber)
        MyBase.New(vIGrabber)
    End Sub

End Class
End Namespace
