' A button that resets its linked TextBoxInput's pending value to the committed one through
' Cancel. It is labelled "Cancel" and keeps a two-way link with the box.
Option Strict On
Option Explicit On


Imports DALDATOR.Framework.Core.Basics
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.Enums
Imports System.ComponentModel

Namespace Classes
<System.Diagnostics.DebuggerNonUserCode()> _
Public Class TextBoxInputCancelButton
    Inherits TextBoxInputButton

    Protected Overrides Sub FunctionToDo()
        _TextBoxInput.Cancel()
    End Sub

    Public Sub New()
        Text = "Cancel"
    End Sub


    Public Sub SetCancelMode(ByVal value As Enums.TextBoxInputButtonMode)
        SetButtonMode(value)
    End Sub


    Public Overrides Sub SetTextBoxInput(ByVal value As TextBoxInput)
        MyBase.SetTextBoxInput(value)
        If value Is Nothing Then Exit Sub
        ' Stops the mutual SetCancelButton/SetTextBoxInput calls once both sides are linked.
        If value.CancelButton Is Me Then Exit Sub
        value.SetCancelButton(Me)
    End Sub


    Public ReadOnly Property CancelMode() As Enums.TextBoxInputButtonMode
        Get
            Return ButtonMode
        End Get
    End Property

End Class
End Namespace
