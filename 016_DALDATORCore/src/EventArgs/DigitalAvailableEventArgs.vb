' Event data that lets a handler read a digital display's image, reading, average, unit, format,
' text, switch contacts and colours through IDigitalDisplayProperty, without being handed the
' display itself. The constructor is the only place the wrapped display is set, and every getter
' reads from that single field, so all properties describe the same display. Two reads of value in
' one handler can therefore differ if the display changes between them.
Imports DALDATOR.Core.INTERFACEs

Namespace EventArgs
    ''' <summary>
    ''' Forwards every property to the wrapped display at the moment it is read, so a handler that
    ''' reads late sees the later state. The display must not be Nothing.
    ''' </summary>
    <DebuggerNonUserCode()>
    Public Class DigitalAvailableEventArgs
        Inherits System.EventArgs
        Implements IDigitalDisplayProperty

#Region "Implements"
        ''' <summary>
        ''' Overridable, so a derived event-args type can return its own value here instead of the
        ''' display's.
        ''' </summary>
        Public Overridable ReadOnly Property Bitmap As System.Drawing.Bitmap Implements INTERFACEs.IDigitalDisplayProperty.Bitmap
            Get
                Return _vDigitalDisplay.Bitmap
            End Get
        End Property

        Public Overridable ReadOnly Property Filter As INTERFACEs.IAvgBuilder Implements INTERFACEs.IDigitalDisplayProperty.Filter
            Get
                Return _vDigitalDisplay.Filter
            End Get
        End Property

        Public Overridable ReadOnly Property value As Double Implements INTERFACEs.IDigitalDisplayProperty.value
            Get
                Return _vDigitalDisplay.value
            End Get
        End Property

        ''' <summary>
        ''' The average is taken from the display as it stands. This class does not compute it from
        ''' Filter or from value.
        ''' </summary>
        Public Overridable ReadOnly Property valueAvg As Double Implements INTERFACEs.IDigitalDisplayProperty.valueAvg
            Get
                Return _vDigitalDisplay.valueAvg
            End Get
        End Property

#End Region

#Region "ConvenienceProperty"
        ''' <summary>
        ''' Unit and Format are the only members that are not Overridable, so a subclass always
        ''' reports the display's own unit and format.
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
#End Region

        ''' <summary>
        ''' Stores the reference and takes no snapshot.
        ''' </summary>
        Public Sub New(ByVal vDigitalDisplay As INTERFACEs.IDigitalDisplay)
            _vDigitalDisplay = vDigitalDisplay
        End Sub
        ''' <summary>
        ''' Never reassigned after construction. If it is Nothing, construction still succeeds, and
        ''' each getter throws NullReferenceException on its first read.
        ''' </summary>
        Private _vDigitalDisplay As INTERFACEs.IDigitalDisplay
        Public Overridable ReadOnly Property Text As String Implements IDigitalDisplayProperty.Text
            Get
                Return _vDigitalDisplay.Text
            End Get
        End Property

        ''' <summary>
        ''' This property is not part of IDigitalDisplayProperty, so it can only be reached through
        ''' this concrete type.
        ''' </summary>
        Public Overridable ReadOnly Property SwitchContactCollection As Classes.DALDATORSwitchContactCollection Implements DALDATOR.Core.INTERFACEs.IDigitalDisplayProperty.SwitchContactCollection
            Get
                Return _vDigitalDisplay.SwitchContactCollection
            End Get
        End Property

        ''' <summary>
        ''' Read separately from SwitchContactCollection, so a handler that reads both at different
        ''' moments may get a contact and a collection taken from different display states.
        ''' </summary>
        Public Overridable ReadOnly Property ActiveSwitchContact As ISwitchContact Implements IDigitalDisplayProperty.ActiveSwitchContact
            Get
                Return _vDigitalDisplay.ActiveSwitchContact
            End Get
        End Property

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
