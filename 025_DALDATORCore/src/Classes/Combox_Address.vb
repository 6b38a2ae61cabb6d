' A ComboBox whose Address property reads back the box's text. A two-character value set on it
' goes through the overridable Refresh to ComPort.InitComboBox_Address as the default.
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
    Public Class Combox_Address
        Inherits Windows.Forms.ComboBox

        Public Overridable Sub Refresh(defaultAddress As String)
            Classes.ComPort.InitComboBox_Address(Me, defaultAddress)
        End Sub


        <ComponentModel.Browsable(False)>
        <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
        <ComponentModel.EditorBrowsableAttribute(ComponentModel.EditorBrowsableState.Always)>
        Property Address As String
            Get
                Return Me.Text
            End Get
            Set(value As String)
                ' Nothing, an empty string or any length other than two is ignored, so the box is
                ' left as it was.
                If (Not String.IsNullOrEmpty(value)) AndAlso value.Length = 2 Then
                    Refresh(value)
                End If
            End Set
        End Property


    End Class
End Namespace
