' Offers an IOsiControl to handlers in a cancelable event.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports System.ComponentModel

Namespace EventArgs
    <Diagnostics.DebuggerNonUserCode()> _
    Public Class OsiControlCancelEventArgs
        Inherits CancelEventArgs

        ''' <summary>
        ''' Public, so any code can replace the control; the read-only OsiControl property then
        ''' returns the new value.
        ''' </summary>
        Public _osiControl As IOsiControl

        Public Sub New(ByVal osiControl As IOsiControl)
            _osiControl = osiControl
        End Sub

        ''' <summary>
        ''' Gets the OsiControl for this event.
        ''' </summary>
        Public ReadOnly Property OsiControl() As IOsiControl
            Get
                Return _osiControl
            End Get
        End Property

    End Class


End Namespace
