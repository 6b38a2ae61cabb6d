' Three buttons plug into a TextBoxInput: one calls its Accept, one calls its Cancel, and one does
' nothing when clicked, so it only takes the focus. When a button is given an input through
' SetTextBoxInput, it first lets the base class store it and then registers itself in the matching
' slot of that input, so the link runs both ways. The accept and cancel buttons expose the base
' button mode under their own names, while the focus button hides that mode from code and
' designers.
Imports DALDATOR.Core.Classes.Theme

Namespace Classes
    Public Class TextBoxInputAcceptButton
        Inherits TextBoxInputButton

        Public Sub New()
            MyBase.New
            Text = "Ok"
        End Sub
        Protected Overrides Sub FunctionToDo()
            ' Fails at once with the parameter name when no input has been linked, rather than
            ' failing inside Accept.
            If _TextBoxInput Is Nothing Then Throw New ExNullParamException("TextBoxInput")
            TextBoxInput.Accept()
        End Sub
        Public Sub SetAcceptMode(value As Enums.TextBoxInputButtonMode)

            SetButtonMode(value)
        End Sub
        Public Overrides Sub SetTextBoxInput(value As TextBoxInput)
            MyBase.SetTextBoxInput(value)
            ' A null input only reaches the base. The identity check skips registration when the
            ' input already holds this button, so calls between the two setters stop once both
            ' sides agree.
            If value Is Nothing OrElse value.AcceptButton Is Me Then Exit Sub
            value.SetAcceptButton(Me)
        End Sub
        Public ReadOnly Property AcceptMode As Enums.TextBoxInputButtonMode
            Get
                AcceptMode = ButtonMode
            End Get
        End Property
    End Class


    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Public Class TextBoxInputCancelButton
        Inherits TextBoxInputButton

        Public Sub New()
            MyBase.New()
            Text = "Cancel"
        End Sub

        Protected Overrides Sub FunctionToDo()
            _TextBoxInput.Cancel()
        End Sub

        Public Sub SetCancelMode(value As Enums.TextBoxInputButtonMode)
            SetButtonMode(value)
        End Sub
        Public Overloads Overrides Sub SetTextBoxInput(value As TextBoxInput)
            MyBase.SetTextBoxInput(value)
            ' Same two-way registration as the accept button, but against the input's cancel slot.
            If value Is Nothing OrElse value.CancelButton Is Me Then Exit Sub
            value.SetCancelButton(Me)
        End Sub
        Public ReadOnly Property CancelMode As Enums.TextBoxInputButtonMode
            Get
                Return ButtonMode
            End Get
        End Property
    End Class

    ''' <summary>
    ''' This is a Button that is ment to consume the focus when it is clicked.
    ''' The Button performs no function other than to take the focus.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Class TextBoxInputFocusButton
        Inherits TextBoxInputButton

        Public Sub New()
            MyBase.New()
            Text = "Focus"
        End Sub
        Protected Overrides Sub FunctionToDo()
        End Sub
        Protected Overrides Sub SetState()
            ' Invoke runs this same method again on the control's UI thread, where the else branch
            ' then runs.
            If InvokeRequired Then
                Invoke(New System.Threading.ThreadStart(AddressOf SetState))
            Else
                ' Writing the text back unchanged takes the place of the base SetState, which is
                ' never called from here.
                MyBase.Text = MyBase.Text
            End If
        End Sub

        Public Overloads Overrides Sub SetTextBoxInput(value As TextBoxInput)
            MyBase.SetTextBoxInput(value)
            If value Is Nothing OrElse value.FocusControl Is Me Then Exit Sub
            value.SetFocusControl(Me)
        End Sub

#Region "Hide"
        ''' <summary>
        ''' Obsolete with the error flag makes any use of this member through this type fail to
        ''' compile. The other attributes keep it out of IntelliSense, the property grid and
        ''' designer serialization.
        ''' </summary>
        <System.Obsolete("Accessing SetButtonMode is invalid", True), _
         System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
         System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), _
         System.ComponentModel.Browsable(False)> _
        Public Overloads Overrides Sub SetButtonMode(value As DALDATOR.Core.Enums.TextBoxInputButtonMode)
            MyBase.SetButtonMode(value)
        End Sub
        <System.Obsolete("Accessing the ButtonMode Property is invalid", True), _
         System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
         System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), _
         System.ComponentModel.Browsable(False)> _
        Public Overloads Overrides ReadOnly Property ButtonMode As Enums.TextBoxInputButtonMode
            Get
                Return MyBase.ButtonMode
            End Get
        End Property
#End Region

    End Class

End Namespace
