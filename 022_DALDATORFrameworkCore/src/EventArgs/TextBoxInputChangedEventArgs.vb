Imports DALDATOR.Framework.Core.Classes
Imports System.ComponentModel
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Enums
Imports System.Windows.Forms

Namespace EventArgs
    ''' <summary>
    ''' Provide data for the ValueChanged event of a <see cref="Classes.TextBoxInput">TextBoxInput</see>.
    ''' </summary>
    <Diagnostics.DebuggerDisplay("{ToString}")> _
    <Diagnostics.DebuggerNonUserCode()> _
    Public Class TextBoxInputChangedEventArgs
        Inherits System.EventArgs

        ''' <summary>
        ''' Holds the TextBoxInput that raised the event. The properties below read through it on
        ''' each access, so they show the input's state when read, not when the event was raised.
        ''' </summary>
        Friend _TextBoxInput As TextBoxInput

        ''' <summary>
        ''' Initialize a new instance of the <see cref="TextBoxInputChangedEventArgs"/> class.
        ''' </summary>
        ''' <param name="textBoxInput">Is a <see cref="Classes.TextBoxInput">TextBoxInput</see> class instance that raised the ValueChanged event.</param>
        Public Sub New(ByVal textBoxInput As TextBoxInput)
            _TextBoxInput = textBoxInput
        End Sub


        ''' <summary>
        ''' Gets the value of the textbox input.
        ''' </summary>
        Public ReadOnly Property value As Double
            Get
                ' This is read from the source every time. A handler that reads it twice can get
                ' two different values if the input changes in between.
                Return _TextBoxInput.value
            End Get
        End Property


        ''' <summary>
        ''' Gets a value that indicates whether the value of the textbox input is out of range.
        ''' </summary>
        Public ReadOnly Property ValueOutOfRange As Boolean
            Get
                Return _TextBoxInput.ValueOutOfRange
            End Get
        End Property

    End Class
End Namespace
