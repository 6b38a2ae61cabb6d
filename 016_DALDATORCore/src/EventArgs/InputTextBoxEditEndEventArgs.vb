' Event data for InputTextBox._EditEdit. It carries only the reason the edit ended, Accept or
' Cancel, fixed when the object is constructed.
Namespace EventArgs
    <DebuggerNonUserCode()> _
    Public Class InputTextBoxEditEndEventArgs
        Inherits System.EventArgs

        'Fields
        Private _endEditReason As Enums.TextBoxInputEndEditReason

        'Constructor
        Public Sub New(ByVal endEditReason As Enums.TextBoxInputEndEditReason)
            MyBase.New()
            _endEditReason = endEditReason
        End Sub

        'Properties
        Public ReadOnly Property EndEditReason() As Enums.TextBoxInputEndEditReason
            Get
                Return _endEditReason
            End Get
        End Property

    End Class
End Namespace
