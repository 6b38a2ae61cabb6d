' Defines a digital readout assembled from function, property and event parts plus IBaseClassEx
' and IProcessEx. Values arrive through SetValue overloads that each take a bitmap container size.
' They are read back as value, valueAvg, Unit, Format, Text and Bitmap. The colouring works with a
' default colour, a back colour, an IAvgBuilder filter and a switch contact collection.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports System.ComponentModel

Namespace INTERFACEs
    <TypeConverter(GetType(ExpandableObjectConverter))> _
    Public Interface IDigitalDisplay
        Inherits IDigitalDisplayFunction, _
                IDigitalDisplayProperty, _
                IDigitalDisplayEvent, _
                IBaseClassEx, IProcessEx

#Region "Custom"

        ReadOnly Property IsDisposed() As Boolean
        Sub SetDigitalDisplay(ByVal value As IDigitalDisplay)
        ReadOnly Property DigitalDisplay As IDigitalDisplay

#End Region

    End Interface

    Public Interface IDigitalDisplayEvent
        Inherits ISwitchContactCollectionEvent

        ''' <summary>
        ''' The event passes a sender, while OnDigitalAvailable and its delegate take only the event
        ''' arguments.
        ''' </summary>
        Event _EDigitalAvailable(ByVal sender As Object, ByVal e As EventArgs.DigitalAvailableEventArgs)
        Sub OnDigitalAvailable(ByVal e As EventArgs.DigitalAvailableEventArgs)
        Delegate Sub OnDigitalAvailableDelegate(ByVal e As EventArgs.DigitalAvailableEventArgs)

    End Interface

    Public Interface IDigitalDisplayFunction

        ''' <summary>
        ''' The overloads differ in which of format, unit and default colour are supplied; the
        ''' Object overload takes all five arguments and is the only one whose value is neither a
        ''' String nor a Double.
        ''' </summary>
        Sub SetValue(ByVal value As String, ByVal vBitmapContainerSize As Size, ByVal vDefaultColor As Color)
        Sub SetValue(ByVal value As Double, ByVal vBitmapContainerSize As Size, ByVal vDefaultColor As Color)
        Sub SetValue(ByVal value As Double, ByVal vUnit As String, ByVal vBitmapContainerSize As Size, ByVal vDefaultColor As Color)
        Sub SetValue(ByVal value As Double, ByVal vFormat As String, ByVal vUnit As String, ByVal vBitmapContainerSize As Size)
        Sub SetValue(ByVal value As Object, ByVal vFormat As String, ByVal vUnit As String, _
                     ByVal vBitmapContainerSize As Size, ByVal vDefaultColor As Color)

        Sub SetDefaultColor(ByVal value As Color)
        Sub SetDisplayBackColor(ByVal value As Color)
        Sub SetFilter(ByVal value As IAvgBuilder)
        Sub SetSwitchContactCollection(ByVal value As ISwitchContactCollection)

    End Interface

    Public Interface IDigitalDisplayProperty

        ReadOnly Property value() As Double
        ReadOnly Property valueAvg() As Double
        ReadOnly Property Unit() As String
        ReadOnly Property Format() As String
        ReadOnly Property Text() As String
        ReadOnly Property Bitmap() As Bitmap
        ReadOnly Property DefaultColor() As Color
        ReadOnly Property DisplayBackColor() As Color
        ReadOnly Property Filter() As IAvgBuilder
        ReadOnly Property ActiveSwitchContact() As ISwitchContact
        ''' <summary>
        ''' The getter returns the concrete DALDATORSwitchContactCollection class, while
        ''' SetSwitchContactCollection accepts any ISwitchContactCollection.
        ''' </summary>
        ReadOnly Property SwitchContactCollection() As Classes.DALDATORSwitchContactCollection
        ReadOnly Property ActiveColor() As Color

    End Interface

End Namespace
