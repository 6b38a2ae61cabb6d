' Reports a header check box's checked state in a cancelable event.
Imports System.ComponentModel
Namespace EventArgs
    Public Class DataGridViewCheckBoxHeaderCellEventArgs
        Inherits CancelEventArgs

        Private _Checked As Boolean
        Public ReadOnly Property Checked() As Boolean
            Get
                Return _Checked
            End Get
        End Property
        Public Sub New(ByVal checkedValue As Boolean)
            _Checked = checkedValue

        End Sub
        ''' <summary>
        ''' Passing cancel to the base constructor presets Cancel; the one-argument overload leaves
        ''' it False.
        ''' </summary>
        Public Sub New(ByVal checkedValue As Boolean, ByVal cancel As Boolean)
            MyBase.New(cancel)
            _Checked = checkedValue
        End Sub

    End Class
End Namespace
