' Cancelable event data carrying a proposed numeric value for a TextBoxInput. A handler can
' compare it with the input's range and current value, replace it through SetNewValue, or throw an
' out-of-range exception; ToString and DebuggerDisplay show the input itself.
Option Explicit On
Option Strict On
Option Infer On

Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.Structures

Namespace EventArgs

  ''' <summary>
  ''' Delegate function for accepting new value
  ''' </summary>
  <System.Diagnostics.DebuggerDisplay("{ToString}")> _
  Public Class TextBoxInputAcceptingEventArgs
    Inherits System.ComponentModel.CancelEventArgs

    Private _NewValue As Double
    Private ReadOnly _TextBoxInput As TextBoxInput

    ''' <param name="vNewValue">new textbox value</param>
    Public Sub New(ByVal vNewValue As Double, ByVal vTextBoxInput As TextBoxInput)
      SetNewValue(vNewValue)
      _TextBoxInput = vTextBoxInput
    End Sub

    Public Sub ThrowArgumentOutOfRangeException()
      ' Reports the box's current value, not NewValue, as the actual value, with the default
      ' ArgumentOutOfRangeException message.
      Throw New ArgumentOutOfRangeException("value", _TextBoxInput.value, New ArgumentOutOfRangeException().Message)
    End Sub

    Public Sub ThrowArgumentOutOfRangeException(ByVal vParameterName As String, ByVal vMessage As String)
      Throw New ArgumentOutOfRangeException(vParameterName, vMessage)
    End Sub

    Public ReadOnly Property NewValue() As Double
      Get
        Return _NewValue
      End Get
    End Property

    Public Sub SetNewValue(ByVal value As Double)
      _NewValue = value
    End Sub

    Public ReadOnly Property NewValueOutOfRange() As Boolean
      Get
        With _TextBoxInput
          If (.InputType = Enums.TextBoxInputType.Dbl) Then
            ' For Dbl input both the range and the value are multiplied by 1000 before Contains; a
            ' value of 2.5 is tested as 2500.
            Return Not (.Range * 1000).Contains(_NewValue * 1000)
          End If

          Return Not .Range.Contains(_NewValue)
        End With
      End Get
    End Property

    Public ReadOnly Property Range() As DALDATOR.Framework.Core.Structures.RangeF
      Get
        Return _TextBoxInput.Range
      End Get
    End Property

    Public ReadOnly Property TextBoxInput() As TextBoxInput
      Get
        Return _TextBoxInput
      End Get
    End Property

    ''' <summary>
    ''' value must be set => newValue is different from Textbox.value
    ''' </summary>
    Public ReadOnly Property AcceptRequired() As Boolean
      Get
        ' True when NewValue differs from the box's current value; equal values mean nothing has
        ' to be set.
        Return _NewValue <> _TextBoxInput.value
      End Get
    End Property

    Public Overrides Function ToString() As String
      Return _TextBoxInput.ToString
    End Function

  End Class

End Namespace
