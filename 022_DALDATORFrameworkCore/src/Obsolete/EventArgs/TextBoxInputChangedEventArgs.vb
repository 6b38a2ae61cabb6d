' Cancelable event data for a proposed change of a TextBoxInput_Old value. It carries the new
' value, which a handler may replace, plus Handled and MarkText flags and Cancel from
' CancelEventArgs. The read-only properties read range, unit, current value and the accept setting
' from the text box on each access, and fall back to default values when no text box was given.
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Core.Enums
Imports System.ComponentModel

Namespace Obsolete.EventArgs
Public Class TextBoxInputChangedEventArgs
    Inherits CancelEventArgs

#Region " Def "

    Sub New(ByVal vNewValue As Double, ByVal vTextBoxInput As Classes.TextBoxInput_Old)
        MyBase.New()

        _vNewValue = vNewValue

        _vTextBoxInput = vTextBoxInput

    End Sub

#End Region

#Region " Properties "

    Private _vNewValue As Double

    Private _vTextBoxInput As Classes.TextBoxInput_Old

    Private _vMarkText As Boolean

    Private _handled As Boolean


    Property MarkText() As Boolean
        Get

            Return _vMarkText

        End Get
        Set(ByVal value As Boolean)

            _vMarkText = value

        End Set
    End Property


    Property NewValue() As Double
        Get

            Return _vNewValue

        End Get
        Set(ByVal value As Double)

            _vNewValue = value

        End Set
    End Property

    Property Handled() As Boolean
        Get

            Return _handled

        End Get
        Set(ByVal value As Boolean)

            _handled = value

        End Set
    End Property

    ''' <summary>
    ''' For Dbl input, both range and value are multiplied by the text box's InputFormatFactor
    ''' before the containment test: factor 100 turns range 0..1 and value 0.5 into 0..100 and 50.
    ''' Other input types test the raw value. With no text box, the value counts as in range.
    ''' </summary>
    ReadOnly Property NewValueOutOfRange() As Boolean
        Get

            If _vTextBoxInput Is Nothing Then Return False

            With _vTextBoxInput

                If .InputType = TextBoxInputType.Dbl Then
                    Dim FormatFactor As Integer = _vTextBoxInput.TextBoxNum1.InputFormatFactor

                    Return Not (.Range * FormatFactor).Contains(_vNewValue * FormatFactor)
                Else
                    Return Not .Range.Contains(_vNewValue)
                End If
            End With

        End Get
    End Property

    ReadOnly Property CurValue() As Double
        Get

            ' Nothing converts to the property type's default, so without a text box this returns
            ' 0, and AcceptRequired below returns False.
            If _vTextBoxInput Is Nothing Then Return Nothing

            Return _vTextBoxInput.value

        End Get
    End Property


    ReadOnly Property Range() As RangeF
        Get
            If _vTextBoxInput Is Nothing Then Return Nothing
            Return _vTextBoxInput.Range
        End Get
    End Property


    ReadOnly Property Unit() As String
        Get
            If _vTextBoxInput Is Nothing Then Return Nothing
            Return _vTextBoxInput.Unit
        End Get
    End Property

    ReadOnly Property AcceptRequired() As Boolean
        Get
            If _vTextBoxInput Is Nothing Then Return Nothing
            Return _vTextBoxInput.AcceptRequired
        End Get
    End Property

#End Region


End Class
End Namespace
