' Event data asking a handler to show a message box, built either from an exception or from
' explicit text and box settings. The handler returns the user's choice in DialogResult.
Namespace EventArgs
    Public Class ShowMessageRequiredEventArgs : Inherits System.EventArgs

        Private _ex As Exception
        Private _message As String
        Private _style As MsgBoxStyle
        Private _buttons As MessageBoxButtons
        Private _defaultButton As MessageBoxDefaultButton

        Private _dialogResult As DialogResult

        Sub New(ex As Exception)
            _ex = ex

            ' The message is the full exception text from ToString, including the type and stack
            ' trace. A Nothing exception throws here.
            _message = ex.ToString
            ' Exception messages always show as critical with a single OK button.
            _style = MsgBoxStyle.Critical
            _buttons = MessageBoxButtons.OK
            _defaultButton = MessageBoxDefaultButton.Button1

        End Sub

        ''' <summary>
        ''' With this constructor Exception stays Nothing, so handlers must check it before use.
        ''' </summary>
        Sub New(message As String, style As MsgBoxStyle,
                buttons As MessageBoxButtons, defaultButton As MessageBoxDefaultButton)

            _message = message
            _style = style
            _buttons = buttons
            _defaultButton = defaultButton


        End Sub


        Public ReadOnly Property Exception As Exception
            Get
                Return _ex
            End Get
        End Property


#Region "Message"


        Public ReadOnly Property Message As String
            Get
                Return _message
            End Get
        End Property

        Public ReadOnly Property Style As MsgBoxStyle
            Get
                Return _style
            End Get
        End Property

        Public ReadOnly Property Buttons As MessageBoxButtons
            Get
                Return _buttons
            End Get
        End Property

        Public ReadOnly Property DefaultButton As MessageBoxDefaultButton
            Get
                Return _defaultButton
            End Get
        End Property


#End Region

        ''' <summary>
        ''' Reads DialogResult.None until a handler assigns the user's answer.
        ''' </summary>
        Public Property DialogResult As DialogResult
            Get
                Return _dialogResult
            End Get
            Set(value As DialogResult)
                _dialogResult = value
            End Set
        End Property

    End Class
End Namespace
