' Cancelable event data for ROI actions, carrying either a monitor form or an array of ROI objects
' exactly as passed in. Neither class overrides ToString, so the debugger display shows the
' default ToString, which is the type's full name.
Imports System.ComponentModel


Namespace EventArgs
<DebuggerNonUserCode(), DebuggerDisplay("{ToString}")> _
Public Class RoiMonitorEventArgs
    Inherits CancelEventArgs

    Private _vMonitor As Windows.Forms.Form

    Public Sub New(vMonitor As Windows.Forms.Form)
        _vMonitor = vMonitor
    End Sub

    Public ReadOnly Property Monitor As Windows.Forms.Form
        Get
            Return _vMonitor
        End Get
    End Property
End Class

<DebuggerDisplay("{ToString}")> _
Public Class RoiObjectsEventArgs
    Inherits CancelEventArgs

    Private _vRoiObjects As DALDATOR.Core.INTERFACEs.IRoiObject()

    Public Sub New(vRoiObjects As DALDATOR.Core.INTERFACEs.IRoiObject())
        _vRoiObjects = vRoiObjects
    End Sub

    Public ReadOnly Property RoiObjects As DALDATOR.Core.INTERFACEs.IRoiObject()
        Get
            Return _vRoiObjects
        End Get
    End Property

End Class
End Namespace
