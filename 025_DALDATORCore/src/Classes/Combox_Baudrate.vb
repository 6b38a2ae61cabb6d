' A ComboBox whose Refresh and Baudrate setter refill it through ComPort.InitComboBox_Baudrate,
' and whose getter turns the shown text back into a Baudrate.
Imports DALDATOR.Core.Enums
Imports System.ComponentModel
Imports System.IO.Ports

Namespace Classes
Public Class Combox_Baudrate
    Inherits ComboBox

    Public Overridable Sub Refresh(ByVal defaultBaudrate As DALDATOR.Core.Enums.Baudrate)
        ComPort.InitComboBox_Baudrate(Me, defaultBaudrate)
    End Sub

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Browsable(False)> _
    <EditorBrowsable(EditorBrowsableState.Always)> _
    Public Property Baudrate() As Baudrate
        Get
            If Me.Text = "" Then Return 19200 'Default => da das Feld nichts enthält
            ' The item text is the enum name without Bd, such as 19200; Enum.Parse reads a digit
            ' string as a numeric value, not as a name.
            Return [Enum].Parse(GetType(Baudrate), Me.Text)
        End Get

        Set(ByVal value As Baudrate)
            Refresh(value)
        End Set
    End Property
End Class
End Namespace
