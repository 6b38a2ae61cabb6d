' Exposes the state of an IDigitalDisplay to handlers: bitmap, averaging filter, raw and averaged
' values, unit, format, text, switch contacts and colors. Only the display reference is stored, so
' each property reads the display at access time and returns whatever it currently holds. Most
' properties are Overridable so a derived class can substitute its own values; Unit and Format are
' not.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Classes
Imports System.Drawing

Namespace EventArgs
    <Diagnostics.DebuggerNonUserCode()> _
    Public Class DigitalAvailableEventArgs
        Inherits System.EventArgs
        Implements IDigitalDisplayProperty

        ''' <summary>
        ''' Must be non-Nothing, because every property dereferences it.
        ''' </summary>
        Private _vDigitalDisplay As IDigitalDisplay

        Public Sub New(ByVal vDigitalDisplay As IDigitalDisplay)
            _vDigitalDisplay = vDigitalDisplay
        End Sub

        Public Overridable ReadOnly Property Bitmap As System.Drawing.Bitmap Implements IDigitalDisplayProperty.Bitmap
            Get
                Return _vDigitalDisplay.Bitmap
            End Get
        End Property
        Public Overridable ReadOnly Property Filter As IAvgBuilder Implements IDigitalDisplayProperty.Filter
            Get
                Return _vDigitalDisplay.Filter
            End Get
        End Property
        ''' <summary>
        ''' value and valueAvg both come straight from the display; no averaging is done in this
        ''' class.
        ''' </summary>
        Public Overridable ReadOnly Property value As Double Implements IDigitalDisplayProperty.value
            Get
                Return _vDigitalDisplay.value
            End Get
        End Property
        Public Overridable ReadOnly Property valueAvg As Double Implements IDigitalDisplayProperty.valueAvg
            Get
                Return _vDigitalDisplay.valueAvg
            End Get
        End Property
        ''' <summary>
        ''' Not Overridable, unlike its neighbours, so a derived class cannot change Unit or Format.
        ''' </summary>
        Public ReadOnly Property Unit As String Implements IDigitalDisplayProperty.Unit
            Get
                Return _vDigitalDisplay.Unit
            End Get
        End Property
        Public ReadOnly Property Format As String Implements IDigitalDisplayProperty.Format
            Get
                Return _vDigitalDisplay.Format
            End Get
        End Property
        Public Overridable ReadOnly Property Text As String Implements IDigitalDisplayProperty.Text
            Get
                Return _vDigitalDisplay.Text
            End Get
        End Property
        ''' <summary>
        ''' Not part of IDigitalDisplayProperty, so callers holding only the interface cannot reach
        ''' the collection through it.
        ''' </summary>
        Public Overridable ReadOnly Property SwitchContactCollection As DALDATORSwitchContactCollection
            Get
                Return _vDigitalDisplay.SwitchContactCollection
            End Get
        End Property
        Public Overridable ReadOnly Property ActiveSwitchContact As ISwitchContact Implements IDigitalDisplayProperty.ActiveSwitchContact
            Get
                Return _vDigitalDisplay.ActiveSwitchContact
            End Get
        End Property
        ''' <summary>
        ''' The three colors are forwarded as Color values and read afresh on each access.
        ''' </summary>
        Public Overridable ReadOnly Property DefaultColor As Color Implements IDigitalDisplayProperty.DefaultColor
            Get
                Return _vDigitalDisplay.DefaultColor
            End Get
        End Property
        Public Overridable ReadOnly Property DisplayBackColor As Color Implements IDigitalDisplayProperty.DisplayBackColor
            Get
                Return _vDigitalDisplay.DisplayBackColor
            End Get
        End Property
        Public Overridable ReadOnly Property ActiveColor As Color Implements IDigitalDisplayProperty.ActiveColor
            Get
                Return _vDigitalDisplay.ActiveColor
            End Get
        End Property
    End Class
End Namespace
