' Cancellable event data for a grid header check box. Checked holds the state given to the
' constructor and cannot change afterwards. Cancel, inherited from CancelEventArgs, starts False
' unless the second constructor presets it.
Imports System.ComponentModel

Namespace EventArgs

    Public Class DataGridViewCheckBoxHeaderCellEventArgs
        Inherits CancelEventArgs

        Private _Checked As Boolean
        ''' <summary>
        ''' Flag whether HeaderCheckbox is Mark as Checked.
        ''' </summary>
        Public ReadOnly Property Checked() As Boolean
            Get
                Return Me._Checked
            End Get
        End Property

        ''' <summary>
        ''' ctor
        ''' </summary>
        Public Sub New(checkedValue As Boolean)
            MyBase.New()

            Me._Checked = checkedValue
        End Sub
        ''' <summary>
        ''' ctor
        ''' </summary>
        Public Sub New(checkedValue As Boolean, cancel As Boolean)
            MyBase.New(cancel)

            Me._Checked = checkedValue
        End Sub


    End Class


End Namespace
