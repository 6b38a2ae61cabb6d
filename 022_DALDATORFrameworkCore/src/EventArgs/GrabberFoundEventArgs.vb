' Offers a found grabber to handlers, who can decline it through Cancel. The public field is
' read-only and can be assigned only in the constructor.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports System.ComponentModel

Namespace EventArgs
    <Diagnostics.DebuggerNonUserCode()> _
    Public Class GrabberFoundEventArgs
        Inherits CancelEventArgs

        Public ReadOnly Grabber As IGrabber


        Public Sub New(ByVal vGrabber As IGrabber)
            Grabber = vGrabber
        End Sub


    End Class
End Namespace
