' Declares a digital value display in separate event, property and function parts, which
' IDigitalDisplay combines with IBaseClassEx and IProcessEx. The SetValue overloads take the value
' as a String, a Double or an Object, together with a bitmap container size, and four of the five
' also take a default color. The properties expose the value, its average, the unit, format, text,
' bitmap and colors. A filter and a switch contact collection are attached through setters.
Option Explicit On
Option Infer On

Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.EventArgs
Namespace INTERFACEs

Public Interface IDigitalDisplayEvent
    Inherits ISwitchContactCollectionEvent

    Event _EDigitalAvailable(sender As Object, e As DigitalAvailableEventArgs)     'GUI
    ''' <summary>
    ''' Has the same single parameter as OnDigitalAvailable, so that method can be bound to it.
    ''' Unlike the event, it carries no sender.
    ''' </summary>
    Delegate Sub OnDigitalAvailableDelegate(e As DigitalAvailableEventArgs)
    Sub OnDigitalAvailable(e As DigitalAvailableEventArgs)                           'GUI
End Interface

Public Interface IDigitalDisplayProperty

    ReadOnly Property value As Double

    ReadOnly Property valueAvg As Double

    ReadOnly Property Unit As String

    ReadOnly Property Format As String

    ReadOnly Property Text As String

    ReadOnly Property Bitmap As Bitmap

    ReadOnly Property DefaultColor As Color

    ReadOnly Property DisplayBackColor As Color

    ''' <summary>
    ''' Typed as IAvgBuilder, the same type SetFilter accepts. valueAvg is exposed next to value as
    ''' a separate reading.
    ''' </summary>
    ReadOnly Property Filter As IAvgBuilder


    ''' <summary>
    ''' A single active ISwitchContact, while SetSwitchContactCollection takes the whole collection.
    ''' </summary>
    ReadOnly Property ActiveSwitchContact As ISwitchContact

    ReadOnly Property ActiveColor As Color

End Interface


Public Interface IDigitalDisplayFunction

    Sub SetValue(ByVal value As String,
                 ByVal vBitmapContainerSize As Size,
                 ByVal vDefaultColor As Color)

    Sub SetValue(ByVal value As Double,
                       ByVal vBitmapContainerSize As Size,
                       ByVal vDefaultColor As Color)

    Sub SetValue(ByVal value As Double, ByVal vUnit As String,
                       ByVal vBitmapContainerSize As Size,
                       ByVal vDefaultColor As Color)

    ''' <summary>
    ''' This is the only SetValue overload here without a default color parameter.
    ''' </summary>
    Sub SetValue(ByVal value As Double, ByVal vFormat As String,
                       ByVal vUnit As String,
                       ByVal vBitmapContainerSize As Size)

    ''' <summary>
    ''' Types the value as Object, unlike the String and Double overloads. It is the only overload
    ''' that takes format, unit, container size and default color together.
    ''' </summary>
    Sub SetValue(value As Object,
                ByVal vFormat As String,
                ByVal vUnit As String,
                ByVal vBitmapContainerSize As Size,
                ByVal vDefaultColor As Color)

    Sub SetDefaultColor(value As Color)

    Sub SetDisplayBackColor(ByVal value As Color)

    Sub SetFilter(ByVal value As IAvgBuilder)

    Sub SetSwitchContactCollection(ByVal value As ISwitchContactCollection)

End Interface


''' <summary>
''' ExpandableObjectConverter lets a PropertyGrid show a property of this type as an expandable node
''' listing its members.
''' </summary>
<TypeConverter(GetType(ExpandableObjectConverter))>
Public Interface IDigitalDisplay
    Inherits IBaseClassEx, IProcessEx
    Inherits IDigitalDisplayFunction
    Inherits IDigitalDisplayProperty
    Inherits IDigitalDisplayEvent

    Sub SetDigitalDisplay(value As IDigitalDisplay)

    ReadOnly Property DigitalDisplay As IDigitalDisplay

    ReadOnly Property IsDisposed As Boolean

End Interface


End Namespace
