' A ComboBox whose Refresh and Portname setter refill it with current serial port names through
' ComPort.InitComboBox_Portname, while the getter returns the shown text.
Imports DALDATOR.Core.Enums
Imports System.ComponentModel
Imports System.IO.Ports

Namespace Classes
Public Class Combox_Portname
    Inherits ComboBox

    Public Overridable Sub Refresh(ByVal defaultComPort As String)
        ComPort.InitComboBox_Portname(Me, defaultComPort)
    End Sub

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Browsable(False)> _
    <EditorBrowsable(EditorBrowsableState.Always)> _
    Public Property Portname() As String
        Get
            Return Me.Text
        End Get

        Set(ByVal value As String)
            ' A null or empty value leaves the list and selection as they are instead of
            ' refilling.
            If String.IsNullOrEmpty(value) Then Exit Property
            Refresh(value)
        End Set
    End Property
End Class
End Namespace
