' An abstract picture box base whose ToString returns the control's Name, which the debugger
' display attribute also shows.
Option Strict On
Imports System.ComponentModel

Namespace DALDATOR.Devices.Forms
    <ToolboxItem(False)>
    <System.Diagnostics.DebuggerDisplay("{ToString}")>
    <ToolboxBitmap(GetType(PictureBox))>
    Public MustInherit Class DeviceContainerMenuHost
        Inherits PictureBox

        Public Overrides Function ToString() As String
            Return String.Format("{0}", Name)
        End Function

    End Class
End Namespace
