' A button that does nothing when clicked and serves as the control TextBoxInput focuses after
' Accept or Cancel. Linking it registers it as the box's FocusControl. SetButtonMode and
' ButtonMode are hidden and marked Obsolete as errors, so code cannot call them. The mode
' therefore stays the EnableByDifferentInput default set by the base constructor.
Namespace Classes
<System.Diagnostics.DebuggerNonUserCode()> _
Public Class TextBoxInputFocusButton
    Inherits TextBoxInputButton

    Protected Overrides Sub FunctionToDo()
    End Sub

    Protected Overrides Sub SetState()
        ' Unlike the base, only the text is re-applied, so the computed Enabled and Visible are
        ' not pushed to the control. Calls from other threads are marshalled to the UI thread.
        If InvokeRequired Then
            Invoke(New System.Threading.ThreadStart(AddressOf SetState))
        Else
            MyBase.Text = MyBase.Text
        End If
    End Sub


    Public Sub New()
        Text = "Focus"
    End Sub


    Public Overrides Sub SetTextBoxInput(ByVal value As TextBoxInput)
        MyBase.SetTextBoxInput(value)
        If value Is Nothing Then Exit Sub
        ' Ends the mutual SetFocusControl/SetTextBoxInput calls once the box already points here.
        If value.FocusControl Is Me Then Exit Sub
        value.SetFocusControl(Me)
    End Sub

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.Obsolete("Accessing SetButtonMode is invalid", True)> _
    Public Overrides Sub SetButtonMode(ByVal value As Enums.TextBoxInputButtonMode)
        MyBase.SetButtonMode(value)
    End Sub

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.Obsolete("Accessing the ButtonMode Property is invalid", True)> _
    Public Overrides ReadOnly Property ButtonMode() As Enums.TextBoxInputButtonMode
        Get
            Return MyBase.ButtonMode
        End Get
    End Property

End Class
End Namespace
