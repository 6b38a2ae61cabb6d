' Event data for InputTextBox._Accepting. Every value is read live from the text box, so handlers
' see the pending value, the committed value and the range checks as they are at that moment. A
' handler that sets Cancel makes Accept discard the pending edit instead of committing it.
Namespace EventArgs
    <DebuggerNonUserCode()> _
    Public Class InputTextBoxAcceptingEventArgs
        Inherits System.EventArgs

        'Fields
        Private _cancel As Boolean
        Private _inputTextBox As Classes.InputTextBox

        'Constructor
        Public Sub New(ByVal inputTextBox As Classes.InputTextBox)
            Me.New(inputTextBox, False)
        End Sub
        Public Sub New(ByVal inputTextBox As Classes.InputTextBox, ByVal cancel As Boolean)
            MyBase.New()

            ' A text box is required, because every property reads from it.
            If (inputTextBox Is Nothing) Then
                Throw New Classes.ExNullParamException("inputTextBox")
            End If

            _inputTextBox = inputTextBox
            _cancel = cancel
        End Sub

        'Properties
        Public ReadOnly Property NewValue() As Single
            Get
                ' Read when called, so it reflects TempValue at that moment.
                Return _inputTextBox.TempValue
            End Get
        End Property
        Public ReadOnly Property NewValueOutOfRange() As Boolean
            Get
                Return _inputTextBox.TempValueOutOfRange
            End Get
        End Property
        Public ReadOnly Property NewValueOnTrack() As Boolean
            Get
                Return _inputTextBox.TempValueOnTrack
            End Get
        End Property
        Public ReadOnly Property CurValue() As Single
            Get
                Return _inputTextBox.Value
            End Get
        End Property
        ''' <summary>
        ''' Starts False unless the two-argument constructor passed True. Accept reads it after all
        ''' handlers have run.
        ''' </summary>
        Public Property Cancel() As Boolean
            Get
                Return _cancel
            End Get
            Set(value As Boolean)
                _cancel = value
            End Set
        End Property

    End Class
End Namespace
