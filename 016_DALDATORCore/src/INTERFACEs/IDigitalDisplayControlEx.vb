' Declares the extra members of digital display controls. The Ex interfaces add switch points, a
' value range, a colour option, display settings and a tool tip. The control interfaces add a
' digital mode and SetValue forms that take a colour. IDigitalDisplayControl joins IDigitalDisplay
' with the control function, property and event parts.
Imports DALDATOR.Core.Enums
Imports System.ComponentModel
Imports DALDATOR.Core.Structures

Namespace INTERFACEs


    Public Interface IDigitalDisplayControlExFunction
        ''' <summary>
        ''' The option is a plain Integer, and the property side offers exactly two colour arrays,
        ''' Option1ColorArray and Option2ColorArray.
        ''' </summary>
        Sub SetActiveColorOption(ByVal value As Integer)
        ''' <summary>
        ''' The settings are typed Object, so any type check is left to the implementation.
        ''' </summary>
        Sub SetDigitalDisplaySettings(ByVal value As Object)
        Sub SetToolTip(ByVal value As ToolTip)

        Sub Start()

        ''' <summary>
        ''' Switch points can be given together with the value here or separately through
        ''' SetSwitchPoints; the value range is a Range, not a RangeF.
        ''' </summary>
        Sub SetValue(ByVal value As Double, ByVal vUnit As String, _
                        ByVal vSwitchPoint1 As Double, ByVal vSwitchPoint2 As Double, _
                        ByVal vValueRange As Range)

        Sub SetSwitchPoints(ByVal vSwitchPoint1 As Double, ByVal vSwitchPoint2 As Double)
        Sub SetValue(ByVal value As Double, ByVal vUnit As String, ByVal vValueRange As Range)

    End Interface
    Public Interface IDigitalDisplayControlExProperty

#Region "Public"

#Region "ValueRange"
        ReadOnly Property valueRange() As Range
#End Region

#Region "SwitchContact"
        ReadOnly Property SwitchContact1() As ISwitchContact
        ReadOnly Property SwitchContact2() As ISwitchContact
#End Region

#Region "ActiveColorOption"
        ReadOnly Property ActiveColorOption() As Integer
#End Region

#Region "OptionColorArray"
        ReadOnly Property Option1ColorArray() As Color()
        ReadOnly Property Option2ColorArray() As Color()
#End Region

#End Region

    End Interface

    Public Interface IDigitalDisplayControlFunction

#Region "Public"

#Region "DigitalMode"
        Sub SetDigitalMode(ByVal value As AutoSizeMode)
#End Region

#Region "DigitalValue"

        ''' <summary>
        ''' Unlike the IDigitalDisplayFunction forms, these SetValue overloads take no container
        ''' size.
        ''' </summary>
        Sub SetValue(ByVal value As String, ByVal vDefaultColor As Color)
        Sub SetValue(ByVal value As Double, ByVal vDefaultColor As Color)
        Sub SetValue(ByVal value As Double, ByVal vUnit As String, ByVal vDefaultColor As Color)
        Sub SetValue(ByVal value As Double, ByVal vFormat As String, ByVal vUnit As String, ByVal vDefaultColor As Color)
        Sub SetValue(ByVal value As Double, ByVal vFormat As String, ByVal vUnit As String)

#End Region


#End Region

    End Interface

    Public Interface IDigitalDisplayControlProperty

#Region "Public"

#Region "DigitalMode"

        ReadOnly Property DigitalMode() As AutoSizeMode
#End Region


#End Region

    End Interface

    <TypeConverter(GetType(ExpandableObjectConverter))> _
    Public Interface IDigitalDisplayControl
        Inherits IDigitalDisplay, _
                 IDigitalDisplayControlFunction, _
                 IDigitalDisplayControlProperty, _
                 IDigitalDisplayControlEvent, _
                 IBaseClassEx


#Region "Custom"

        ''' <summary>
        ''' IsDisposed is declared again although IDigitalDisplay already declares it; a single
        ''' property can implement both by listing both in its Implements clause.
        ''' </summary>
        ReadOnly Property IsDisposed() As Boolean
        Sub SetDigitalDisplayControl(ByVal value As IDigitalDisplayControl)
        ReadOnly Property DigitalDisplayControl As IDigitalDisplayControl

#End Region

    End Interface
End Namespace
