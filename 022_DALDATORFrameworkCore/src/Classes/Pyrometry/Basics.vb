' Collects the pyrometry helpers behind one set of Shared members, most of which forward their
' arguments to the class that does the work (Distance, OldDevice, Unit, Lut, mAsimulation,
' Thermostat, Calibration, Emissivity, Temperature) and return its result. GetCMD_* members return
' a command string for a device, such as "df" or "KS", and the matching Getvalue_* member parses
' the device's answer string into a value, so a caller uses them as a pair. GetFixed_* members
' answer capability questions from the device value alone. The class has no fields, so no state is
' shared between calls.
Imports System.ComponentModel
Imports System.Diagnostics

Namespace Classes.Pyrometry
''' <summary>
''' The attributes make an instance expandable in a property grid and show its ToString text in the
''' debugger.
''' </summary>
<TypeConverter(GetType(ExpandableObjectConverter))>
<DebuggerDisplay("{ToString}")>
Public Class Basics

    ''' <summary>
    ''' Distance returns "df" for every device; the vDevice argument does not change the result.
    ''' </summary>
    Public Shared Function GetCMD_Distance(vDevice As Enums.Devices) As String
        Return Classes.Pyrometry.Distance.GetCMD_Distance(vDevice)
    End Function

    ''' <summary>
    ''' Distance strips one trailing carriage return, keeps the last four characters of a numeric
    ''' answer and converts them, so "01234" followed by vbCr gives 1234. Empty or non-numeric
    ''' answers return Helper.Constants.MeasuredDistanceEmpty.
    ''' </summary>
    Public Shared Function Getvalue_Distance(vDevice As Enums.Devices, vAnswer As String) As Integer
        Return Classes.Pyrometry.Distance.Getvalue_Distance(vDevice, vAnswer)
    End Function

    ''' <summary>
    ''' OldDevice returns True only for the device values 50 to 55, 57, 97 and 98 listed in its
    ''' Select Case, and False for all others.
    ''' </summary>
    Public Shared Function GetFixed_OldDevice(vDevice As Enums.Devices) As Boolean
        Return Classes.Pyrometry.OldDevice.GetFixed_IsOldDevice(vDevice)
    End Function

    ''' <summary>
    '''Conversion from FahrenheitTemperatureToCelsius
    ''' </summary>
    ''' <param name="Tf"></param>
    ''' <returns></returns>
    Public Shared Function GetC(Tf As Single) As Single
        ' The Celsius/Fahrenheit conversions and the unit text mapping are done entirely by Unit;
        ' these wrappers add no rounding or checks.
        Return Unit.GetC(Tf)
    End Function

    ''' <summary>
    '''Conversion from CelsiusTemperatureToFahrenheit
    ''' </summary>
    ''' <param name="Tc"></param>
    ''' <returns></returns>
    Public Shared Function GetF(Tc As Single) As Single
        Return Pyrometry.Unit.GetF(Tc)
    End Function

    ''' <summary>
    ''' Convert string value to <c>TempUnit</c>.
    ''' </summary>
    ''' <param name="value">String value to convert.</param>
    ''' <returns><c>TempUnit</c> value.</returns>
    Public Shared Function GetEnumFromUnit(value As String) As Enums.TempUnit
        Return Pyrometry.Unit.GetEnumFromUnit(value)
    End Function

    ''' <summary>
    ''' sets the new value from current float value and current unit to eigther celsius or fahrenheit
    ''' </summary>
    ''' <param name="T">current float value to convert</param>
    ''' <param name="vTempNewUnit">new unit if current unit is equel new unit return current unit value</param>
    ''' <returns></returns>
    Public Shared Function GetCF(T As Single, vTempNewUnit As Enums.TempUnit) As Single
        ' Only T and the target unit reach Unit.GetCF; the current unit of the value is not passed
        ' from here.
        Return Unit.GetCF(T, vTempNewUnit)
    End Function

    ''' <summary>
    ''' Convert <c>TempUnit</c> to string value.
    ''' </summary>
    ''' <param name="value"><c>TempUnit</c> value to convert.</param>
    ''' <returns>String value.</returns>
    Public Shared Function GetUnitFromEnum(value As Enums.TempUnit) As String
        ' Counterpart of GetEnumFromUnit; both mappings live in Unit.
        Return Pyrometry.Unit.GetUnitFromEnum(value)
    End Function

    ''' <summary>
    ''' Berechnung der Lut Daten
    ''' </summary>
    ''' <param name="vSTpointArray">Temperaturen</param>
    ''' <param name="vLutItems"></param>
    ''' <param name="vKa"></param>
    ''' <param name="vKb"></param>
    ''' <param name="vKc"></param>
    ''' <param name="vKd"></param>
    ''' <param name="vMaxError"></param>
    ''' <remarks>Y(x) = Ax3 + Bx2 + Cx + D</remarks>
    Public Shared Sub CalLut(ByVal vSTpointArray() As Structures.STpointF,
                             ByRef vLutItems() As Structures.STpoint,
                             ByRef vKa As Double,
                             ByRef vKb As Double,
                             ByRef vKc As Double,
                             ByRef vKd As Double,
                             ByRef vMaxError As Double,
                             vMode As Enums.LutCalMode)
        ' Lut.CalLut receives vLutItems, the four coefficients and vMaxError ByRef, so whatever it
        ' assigns to them reaches the caller's variables; vMode is passed on to select the
        ' calculation inside Lut.
        Lut.CalLut(vSTpointArray, vLutItems, vKa, vKb, vKc, vKd, vMaxError, vMode)
    End Sub

    ''' <summary>
    ''' Overload for separate input arrays vSIn and vTIn that hands back Int32 tables in vSOut and
    ''' vTOut and only the maximum error, without the coefficients.
    ''' </summary>
    Public Shared Sub CalLut(ByVal vSIn() As Double, ByVal vTIn() As Double,
                             ByRef vSOut() As Int32, ByRef vTOut() As Int32,
                             ByRef vMaxError As Double,
                             vMode As Enums.LutCalMode)
        Lut.CalLut(vSIn, vTIn, vSOut, vTOut, vMaxError, vMode)
    End Sub

    ''' <summary>
    ''' Same as the previous overload, but it also passes vKa to vKd ByRef, for callers that need
    ''' the coefficients as well as the tables.
    ''' </summary>
    Public Shared Sub CalLut(ByVal vSIn() As Double, ByVal vTIn() As Double,
                ByRef vSOut() As Int32, ByRef vTOut() As Int32,
                ByRef vKa As Double,
                ByRef vKb As Double,
                ByRef vKc As Double,
                ByRef vKd As Double,
                ByRef vMaxError As Double,
                vMode As Enums.LutCalMode)
        Lut.CalLut(vSIn, vTIn, vSOut, vTOut, vKa, vKb, vKc, vKd, vMaxError, vMode)
    End Sub

    ''' <summary>
    ''' The coefficients and vMaxError come back through the ByRef arguments filled by Lut.CalABCD.
    ''' Lut.CalABCD returns the accepted point count (it throws on bad samples), which maps to 1 for
    ''' valid coefficients.
    ''' </summary>
    Public Shared Function CalABCD(ByVal vSIn() As Double, ByVal vTIn() As Double,
                                    ByRef vKa As Double,
                                    ByRef vKb As Double,
                                    ByRef vKc As Double,
                                    ByRef vKd As Double,
                                    ByRef vMaxError As Double) As Integer
        ' Only whether the result of Lut.CalABCD is positive matters here: any count above 0
        ' becomes 1, and 0 or a negative value becomes 0. For example, 7 accepted points gives 1.
        Return If(Lut.CalABCD(vSIn, vTIn, vKa, vKb, vKc, vKd, vMaxError) > 0, 1, 0)
    End Function


    ''' <summary>
    ''' The mAsimulation members below all delegate to the mAsimulation class. The GetFixed_ ones
    ''' report, per device, whether the mode exists, how many channels there are and whether a
    ''' channel number is supported, which a caller can check before using the command members.
    ''' </summary>
    Public Shared Function GetFixed_mAsimulationMode_Supported(vDevice As Enums.Devices) As Boolean
        Return Pyrometry.mAsimulation.GetFixed_mAsimulationMode_Supported(vDevice)
    End Function


    Public Shared Function GetFixed_mAsimulation_ChannelCount(vDevice As Enums.Devices) As Integer
        Return Pyrometry.mAsimulation.GetFixed_mAsimulation_ChannelCount(vDevice)
    End Function

    Public Shared Function GetFixed_mAsimulation_ChannelSupported(vDevice As Enums.Devices, vChannelNumber As Integer) As Boolean
        Return Pyrometry.mAsimulation.GetFixed_mAsimulation_ChannelSupported(vDevice, vChannelNumber)
    End Function

    Public Shared Function GetFixed_mAsimulation_AdcBitType(vDevice As Enums.Devices, vOrderNumber As String, v20mA As Integer, vThermostatAvailable As Boolean) As Enums.AdcBitType
        Return Pyrometry.mAsimulation.GetFixed_mAsimulation_AdcBitType(vDevice, vOrderNumber, v20mA, vThermostatAvailable)
    End Function

    ''' <summary>
    ''' Switching the mode on takes no channel, unlike the read and write commands below, whose
    ''' vChannelNumber defaults to 1.
    ''' </summary>
    Public Shared Function GetCMD_mAsimulationMode_On(vDevice As Enums.Devices) As String
        Return Pyrometry.mAsimulation.GetCMD_mAsimulationMode_On(vDevice)
    End Function

    Public Shared Function GetCMD_mAsimulationMode_Off(vDevice As Enums.Devices, Optional vChannelNumber As Integer = 1) As String
        Return Pyrometry.mAsimulation.GetCMD_mAsimulationMode_Off(vDevice)
    End Function

    ''' <summary>
    ''' The three Calibrated reads pair with the Getvalue_mAsimulation_Calibrated parsers further
    ''' down, which take the same device and channel number together with the answer.
    ''' </summary>
    Public Shared Function GetCMD_Read_mAsimulation_Calibrated00mA(vDevice As Enums.Devices, Optional vChannelNumber As Integer = 1) As String
        Return Pyrometry.mAsimulation.GetCMD_Read_mAsimulation_Calibrated00mA(vDevice, vChannelNumber)
    End Function

    Public Shared Function GetCMD_Read_mAsimulation_Calibrated04mA(vDevice As Enums.Devices, Optional vChannelNumber As Integer = 1) As String
        Return Pyrometry.mAsimulation.GetCMD_Read_mAsimulation_Calibrated04mA(vDevice, vChannelNumber)
    End Function

    Public Shared Function GetCMD_Read_mAsimulation_Calibrated20mA(vDevice As Enums.Devices, Optional vChannelNumber As Integer = 1) As String
        Return Pyrometry.mAsimulation.GetCMD_Read_mAsimulation_Calibrated20mA(vDevice, vChannelNumber)
    End Function

    Public Shared Function GetCMD_Write_mAsimulation_Value(vDevice As Enums.Devices, Optional vChannelNumber As Integer = 1) As String
        Return Pyrometry.mAsimulation.GetCMD_Write_mAsimulation_Value(vDevice, vChannelNumber)
    End Function

    Public Shared Function GetCMD_Read_mAsimulation_Value(vDevice As Enums.Devices, Optional vChannelNumber As Integer = 1) As String
        Return Pyrometry.mAsimulation.GetCMD_Read_mAsimulation_Value(vDevice, vChannelNumber)
    End Function


    Public Shared Function Getvalue_mAsimulation_Calibrated00mA(vDevice As Enums.Devices, channelNumber As Integer, vAnswer As String) As String
        Return Pyrometry.mAsimulation.Getvalue_mAsimulation_Calibrated00mA(vDevice, channelNumber, vAnswer)
    End Function

    ''' <summary>
    ''' v0mA goes in by value, but v20mA is ByRef, so mAsimulation can assign to the caller's
    ''' variable while parsing the answer.
    ''' </summary>
    Public Shared Function Getvalue_mAsimulation_Calibrated04mA(vDevice As Enums.Devices, channelNumber As Integer, vAnswer As String, v0mA As Integer, ByRef v20mA As Integer) As String
        Return Pyrometry.mAsimulation.Getvalue_mAsimulation_Calibrated04mA(vDevice, channelNumber, vAnswer, v0mA, v20mA)
    End Function

    Public Shared Function Getvalue_mAsimulation_Calibrated20mA(vDevice As Enums.Devices, channelNumber As Integer, vAnswer As String) As String
        Return Pyrometry.mAsimulation.Getvalue_mAsimulation_Calibrated20mA(vDevice, channelNumber, vAnswer)
    End Function

    Public Shared Function Getvalue_mAsimulation_value(vDevice As Enums.Devices, channelNumber As Integer, vAnswer As String) As String
        Return Pyrometry.mAsimulation.Getvalue_mAsimulation_value(vDevice, channelNumber, vAnswer)
    End Function

    ''' <summary>
    ''' The keyboard lock commands carry no channel; Getvalue_mAsimulation_KeyboardStatus turns the
    ''' reply to the status read into a Boolean.
    ''' </summary>
    Public Shared Function GetCMD_mAsimulation_Keyboard_Read_status(device As Enums.Devices) As String
        Return Pyrometry.mAsimulation.GetCMD_mAsimulation_Keyboard_Read_status(device)
    End Function

    Public Shared Function GetCMD_mAsimulation_Keyboard_Write_Lock(device As Enums.Devices) As String
        Return Pyrometry.mAsimulation.GetCMD_mAsimulation_Keyboard_Write_Lock(device)
    End Function

    Public Shared Function GetCMD_mAsimulation_Keyboard_Write_Unlock(device As Enums.Devices) As String
        Return Pyrometry.mAsimulation.GetCMD_mAsimulation_Keyboard_Write_Unlock(device)
    End Function

    Public Shared Function Getvalue_mAsimulation_KeyboardStatus(device As Enums.Devices, answer As String) As Boolean
        Return Pyrometry.mAsimulation.Getvalue_mAsimulation_KeyboardStatus(device, answer)
    End Function

    ''' <summary>
    ''' The parser for thermostat availability returns a String, not a Boolean.
    ''' </summary>
    Public Shared Function GetCMD_Read_Thermostat_Available(vDevice As Enums.Devices) As String
        Return Classes.Pyrometry.Thermostat.GetCMD_Read_Thermostat_Available(vDevice)
    End Function

    Public Shared Function Getvalue_Thermostat_Available(vDevice As Enums.Devices, vAnswer As String) As String
        Return Classes.Pyrometry.Thermostat.Getvalue_Thermostat_Available(vDevice, vAnswer)
    End Function

    ''' <summary>
    ''' Calibration returns the fixed command "KS" to enter calibration mode and "KE" to leave it,
    ''' the same for every device value.
    ''' </summary>
    Public Shared Function GetCMD_Mode_CalibrationStart(vDevice As Enums.Devices) As String
        Return Classes.Pyrometry.Calibration.GetCMD_Mode_CalibrationStart(vDevice)
    End Function

    Public Shared Function GetCMD_Mode_CalibrationEnd(vDevice As Enums.Devices) As String
        Return Classes.Pyrometry.Calibration.GetCMD_Mode_CalibrationEnd(vDevice)
    End Function

    ''' <summary>
    ''' Emissivity text formatting is done entirely in Emissivity.FromEmissivityToText; the Short
    ''' value is forwarded unchanged.
    ''' </summary>
    Public Shared Function FromEmissivityToText(emissivity As Short) As String
        Return Pyrometry.Emissivity.FromEmissivityToText(emissivity)
    End Function

    Public Shared Function FromTemperatureToText(temperature As String, unit As String) As String
        ' The format is fixed to "0.0" here; a caller that needs another format has to call
        ' Temperature.FromTemperatureToText directly.
        Return Pyrometry.Temperature.FromTemperatureToText(temperature, unit, "0.0")
    End Function

    Public Shared Function GetTemperatureToString(value As String,
                                range As Structures.Range,
                                Optional returnFormat As String = "",
                                Optional msgPILOT As String = "PILT",
                                Optional msgEmpty As String = "Empty",
                                Optional msgWAIT As String = "WAIT...",
                                Optional msgErr1 As String = "Err1",
                                Optional msgErr2 As String = "Err2",
                                Optional msgErrRng As String = "Err Range",
                                Optional msgOVER As String = "OVER",
                                Optional msgLOW As String = "LOW",
                                Optional msgPause As String = "Pause") As String
        ' The message texts are forwarded by position, so their order here must match
        ' Temperature.GetTemperatureToString. A caller passes only the texts it wants to replace,
        ' and the rest keep the defaults listed above.
        Return Pyrometry.Temperature.GetTemperatureToString(value, range, returnFormat, msgPILOT, msgEmpty, msgWAIT, msgErr1, msgErr2, msgErrRng, msgOVER, msgLOW, msgPause)
    End Function

    ''' <summary>
    ''' The flag and temperature lookups each come in two overloads, with and without a
    ''' Structures.Range; only the first of each pair passes a range on to Temperature.
    ''' </summary>
    Public Shared Function GetTemperatureFlag(value As String,
                             range As Structures.Range) As Enums.TemperatureFlag
        Return Pyrometry.Temperature.GetTemperatureFlag(value, range)
    End Function

    Public Shared Function GetTemperatureFlag(value As String) As Enums.TemperatureFlag
        Return Pyrometry.Temperature.GetTemperatureFlag(value)
    End Function

    Public Shared Function GetTemperature(value As String, range As Structures.Range) As Integer
        Return Pyrometry.Temperature.GetTemperature(value, range)
    End Function

    Public Shared Function GetTemperature(value As String) As Integer
        Return Pyrometry.Temperature.GetTemperature(value)
    End Function

    ''' <summary>
    ''' IsFlag has Single and Integer overloads, so either numeric type resolves without a
    ''' conversion at the call site.
    ''' </summary>
    Public Shared Function IsFlag(value As Single) As Boolean
        Return Temperature.IsFlag(value)
    End Function

    Public Shared Function IsFlag(value As Integer) As Boolean
        Return Temperature.IsFlag(value)
    End Function
End Class
End Namespace
