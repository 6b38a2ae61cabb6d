' Carries one temperature reading from a device to event handlers as a read-only bundle. The
' constructor stores the five values once and the properties only return them, so a handler cannot
' alter what other handlers of the same event see. ToString builds the short label that the
' class's debugger display attribute shows, made from the device number, name and temperature.
Imports DALDATOR.Core.Classes.Basics
Imports DALDATOR.Core.Structures

''' <summary>
''' Namespace for all EventArgs
''' </summary>
Namespace EventArgs
    ''' <summary>
    ''' EventArgs class for event IDevice_TemperatureAvailable
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    <System.Diagnostics.DebuggerDisplay("{ToString}")> _
    Public Class TemperatureAvailableEventArgs
        Inherits System.EventArgs


        '-------------------------------------+-------------------------------------
        '                                Variables                                   |
        '-------------------------------------+-------------------------------------
        ' private variables
        Private _vTemperature As Double
        ''' <summary>
        ''' Unit text is kept exactly as passed in; nothing here checks or converts it, so
        ''' Temperature only has meaning when read together with it.
        ''' </summary>
        Private _vUnit As String
        ''' <summary>
        ''' Range of the pyrometer at the time of the reading, handed out unchanged through
        ''' PyrometerRange.
        ''' </summary>
        Private _vPyrometerRange As Range
        Private _vDeviceNr As Integer
        Private _vDeviceName As String


        '-------------------------------------+-------------------------------------
        '                                CtrlCreate                                  |
        '-------------------------------------+-------------------------------------
        ''' <summary>
        ''' Initialization
        ''' </summary>
        Sub New(ByVal vTemperature As Double, ByVal vUnit As String, ByVal vPyrometerRange As Range, ByVal vDeviceNr As Integer, ByVal vDeviceName As String)
            ' The only place any of the five fields is assigned; no member changes them
            ' afterwards, so the arguments stay fixed for as long as the event object lives.
            _vTemperature = vTemperature
            _vUnit = vUnit
            _vPyrometerRange = vPyrometerRange
            _vDeviceNr = vDeviceNr
            _vDeviceName = vDeviceName
        End Sub


        '-------------------------------------+-------------------------------------
        '                                Properties                                  |
        '-------------------------------------+-------------------------------------
        ''' <summary>
        ''' Device Nr
        ''' </summary>
        ReadOnly Property DeviceNr() As Integer
            Get
                Return _vDeviceNr
            End Get
        End Property

        ''' <summary>
        ''' DeviceName
        ''' </summary>
        ReadOnly Property DeviceName() As String
            Get
                Return _vDeviceName
            End Get
        End Property

        ''' <summary>
        ''' readonly property of temperature
        ''' </summary>
        ReadOnly Property Temperature() As Double
            Get
                Return _vTemperature
            End Get
        End Property

        ''' <summary>
        ''' last unit
        ''' </summary>
        ReadOnly Property Unit() As String
            Get
                Return _vUnit
            End Get
        End Property

        ''' <summary>
        ''' Pyrometer range
        ''' </summary>
        ReadOnly Property PyrometerRange() As Range
            Get
                Return _vPyrometerRange
            End Get
        End Property


        Public Overrides Function ToString() As String
            ' Unit and range are left out of the label. For example, device number 2, name "P1"
            ' and temperature 850.5 give "2- P1{850.5}". The number text follows the current
            ' culture's formatting of a Double.
            Return DeviceNr & "- " & DeviceName & "{" & Temperature & "}"
        End Function
    End Class
End Namespace
