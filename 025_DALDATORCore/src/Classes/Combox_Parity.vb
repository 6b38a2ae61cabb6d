' A ComboBox whose Refresh and Parity setter refill it through ComPort.InitComboBox_Parity, and
' whose getter parses the shown text back into a Parity.
Imports DALDATOR.Core.Enums
Imports System.ComponentModel
Imports System.IO.Ports

Namespace Classes
Public Class Combox_Parity
    Inherits ComboBox

    Public Overridable Sub Refresh(ByVal defaultParity As Parity)
        ComPort.InitComboBox_Parity(Me, defaultParity)
    End Sub

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Browsable(False)> _
    <EditorBrowsable(EditorBrowsableState.Always)> _
    Public Property Parity() As Parity
        Get
            If Me.Text = "" Then Return System.IO.Ports.Parity.None 'Default => da das Feld nichts enthält
            ' Items hold the Parity names, so the text parses by name; a text that is no Parity
            ' name makes Enum.Parse throw.
            Return [Enum].Parse(GetType(IO.Ports.Parity), Me.Text)
        End Get

        Set(ByVal value As IO.Ports.Parity)
            Refresh(value)
        End Set
    End Property
End Class
End Namespace
