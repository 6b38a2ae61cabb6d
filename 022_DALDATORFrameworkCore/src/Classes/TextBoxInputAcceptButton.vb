' A button that commits its linked TextBoxInput's pending value through Accept. It is labelled
' "Ok" by default and keeps a two-way link with the box.
Option Strict On
Option Explicit On


Imports DALDATOR.Framework.Core.Basics
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.Enums
Imports System.ComponentModel

Namespace Classes
Public Class TextBoxInputAcceptButton
    Inherits TextBoxInputButton

    Protected Overrides Sub FunctionToDo()
        ' Checks the field rather than the property, failing with a named parameter before Accept
        ' is called.
        If _TextBoxInput Is Nothing Then Throw New ExNullParamException("TextBoxInput")
        TextBoxInput.Accept()
    End Sub

    Public Sub New()
        Text = "Ok"
    End Sub

    Public Sub SetAcceptMode(ByVal value As Enums.TextBoxInputButtonMode)
        SetButtonMode(value)
    End Sub


    Public Overrides Sub SetTextBoxInput(ByVal value As TextBoxInput)
        MyBase.SetTextBoxInput(value)
        If value Is Nothing Then Exit Sub
        ' Stops the mutual SetAcceptButton/SetTextBoxInput calls once both sides point at each
        ' other.
        If value.AcceptButton Is Me Then Exit Sub
        value.SetAcceptButton(Me)
    End Sub


    Public ReadOnly Property AcceptMode() As Enums.TextBoxInputButtonMode
        Get
            Return ButtonMode
        End Get
    End Property

End Class
End Namespace
