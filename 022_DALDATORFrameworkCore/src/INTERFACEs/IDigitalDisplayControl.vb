' Declares a control-level digital display built on IDigitalDisplay. Its SetValue overloads omit
' the bitmap container size that the IDigitalDisplay overloads require. The Ex function and
' property interfaces add switch points, a value Range, color options and a tooltip.
' IDigitalDisplayControl combines the base parts with IDigitalDisplayControlEvent but does not
' inherit the Ex interfaces.
Option Explicit On
Option Infer On

Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.Structures

Namespace INTERFACEs

Public Interface IDigitalDisplayControlFunction

    ''' <summary>
    ''' Uses the Windows Forms AutoSizeMode enumeration, whose members are GrowOnly and
    ''' GrowAndShrink.
    ''' </summary>
    Sub SetDigitalMode(value As AutoSizeMode)

    ' ########################################################
    Sub SetValue(value As String,
                 vDefaultColor As Color)

    Sub SetValue(value As Double,
                 vDefaultColor As Color)

    Sub SetValue(value As Double, vUnit As String,
                 vDefaultColor As Color)

    Sub SetValue(value As Double, vFormat As String, vUnit As String,
                 vDefaultColor As Color)

    ' ########################################################
    Sub SetValue(value As Double,
                 vFormat As String, vUnit As String)


End Interface

Public Interface IDigitalDisplayControlProperty

    '-----------------------------------------------------

    ReadOnly Property DigitalMode() As AutoSizeMode

End Interface


Public Interface IDigitalDisplayControlExFunction

    Sub SetActiveColorOption(value As Int32)

    ''' <summary>
    ''' Takes Object, so this contract does not fix the settings type.
    ''' </summary>
    Sub SetDigitalDisplaySettings(value As Object)

    Sub SetToolTip(value As ToolTip)

    Sub Start()

    ''' <summary>
    ''' Sets two switch points and a Range in one call. SetSwitchPoints sets only the points, and
    ''' the overload below sets only the Range.
    ''' </summary>
    Sub SetValue(value As Double, vUnit As String,
                 vSwitchPoint1 As Double, vSwitchPoint2 As Double,
                 vValueRange As Range)

    Sub SetSwitchPoints(vSwitchPoint1 As Double, vSwitchPoint2 As Double)

    Sub SetValue(value As Double, vUnit As String,
                 vValueRange As Range)

End Interface


Public Interface IDigitalDisplayControlExProperty

    ReadOnly Property valueRange As Range

    ReadOnly Property SwitchContact1 As ISwitchContact

    ReadOnly Property SwitchContact2 As ISwitchContact

    ReadOnly Property ActiveColorOption As Int32

    ReadOnly Property Option1ColorArray As Color()

    ReadOnly Property Option2ColorArray As Color()

End Interface


<TypeConverter(GetType(ExpandableObjectConverter))>
Public Interface IDigitalDisplayControl
    Inherits IDigitalDisplay
    Inherits IDigitalDisplayControlFunction
    Inherits IDigitalDisplayControlProperty
    Inherits IDigitalDisplayControlEvent
    Inherits IBaseClassEx

    Sub SetDigitalDisplayControl(value As IDigitalDisplayControl)

    ReadOnly Property DigitalDisplayControl As IDigitalDisplayControl

    ''' <summary>
    ''' IsDisposed is also declared on IDigitalDisplay. A VB implementer can cover both with one
    ''' property by listing IDigitalDisplay.IsDisposed and IDigitalDisplayControl.IsDisposed in its
    ''' Implements clause.
    ''' </summary>
    ReadOnly Property IsDisposed As Boolean

End Interface

End Namespace
