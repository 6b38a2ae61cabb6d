Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Enums

Namespace Classes.Pyrometry
    ''' <summary> The Daldator Pyrometry Basics Collection </summary>
    '''           Make Sure the Framework is Set to "Microsoft_.NET_3.5"
    <DebuggerDisplay("{ToString}")> _
    <TypeConverter(GetType(ExpandableObjectConverter))> _
    Public Class Basics

#Region "Mode Calibration Start"
        ''' <summary>
        ''' Get the Pyrometer Comand for starting the Calibration mode 
        ''' </summary>
        ''' <param name="vDevice">The Used Pyrometer Device</param>
        ''' <returns>The Command for starting the Calibration mode </returns>
        ''' <remarks>AK500XTR Specific</remarks>
        Public Shared Function GetCMD_Mode_CalibrationStart(ByVal vDevice As Devices) As String
            ' Calibration returns the same start command whatever vDevice holds, so every device
            ' type gets identical text here.
            GetCMD_Mode_CalibrationStart = Calibration.GetCMD_Mode_CalibrationStart(vDevice)
        End Function
#End Region

#Region "Mode Calibration End"
        ''' <summary>
        ''' Get the Pyrometer Comand for ending the Calibration mode 
        ''' </summary>
        ''' <param name="vDevice">The Used Pyrometer Device</param>
        ''' <returns>The Command ending the Calibration mode </returns>
        ''' <remarks>AK500XTR Specific</remarks>
        Public Shared Function GetCMD_Mode_CalibrationEnd(ByVal vDevice As Devices) As String
            ' Calibration returns the same end command whatever vDevice holds. Any device-specific
            ' end handling must be added in Calibration, not here.
            GetCMD_Mode_CalibrationEnd = Calibration.GetCMD_Mode_CalibrationEnd(vDevice)
        End Function
#End Region

#Region "Read Distance"
        ''' <summary>
        ''' Get the pyrometer Command for Reading the Distance
        ''' </summary>
        ''' <param name="vDevice">The Used Device Type</param>
        ''' <returns>The command of getting the distance</returns>
        ''' <remarks>Devices Specific</remarks>
        Public Shared Function GetCMD_Distance(ByVal vDevice As Devices) As String
            ' This class only forwards; the command text for each device lives in Distance. Pass
            ' the reply to Getvalue_Distance with the same device value.
            GetCMD_Distance = Distance.GetCMD_Distance(vDevice)

        End Function


        ''' <summary>
        ''' Get the Value of the Pyrometer Distance
        ''' </summary>
        ''' <param name="vDevice">The Used Device Type</param>
        ''' <param name="vAnswer">The answer to evaluate</param>
        ''' <returns>The distance in millimeter</returns>
        ''' <remarks>Devices Specific</remarks>
        Public Shared Function Getvalue_Distance(ByVal vDevice As Devices, _
                                 ByVal vAnswer As String) As Integer
            ' Parsing of vAnswer, and what happens on an empty or malformed reply, is decided in
            ' Distance, not here.
            Getvalue_Distance = Distance.Getvalue_Distance(vDevice, vAnswer)

        End Function
#End Region

#Region "Emissivity Functions"
        ''' <summary>
        ''' Translates the Emissivity value (Kx1000) to a readable string
        ''' </summary>
        ''' <param name="emissivity">The Emissivity Value</param>
        ''' <returns>The String to display</returns>
        Public Shared Function FromEmissivityToText(ByVal emissivity As Int16) As String
            ' The value is in thousandths. For example, 950 shows as "0.950"; see Emissivity for
            ' the special codes above 2000 and below zero.
            FromEmissivityToText = Pyrometry.Emissivity.FromEmissivityToText(emissivity)
        End Function

#End Region

#Region "Lut Calculations"

        ''' <summary>
        ''' Calculates the Lut items Based on the input Points
        ''' </summary>
        ''' <param name="vSTpointArray">A STpointF array, Must contain at least 7 elements</param>
        ''' <param name="vLutItems">a complete STpoint() Lut table of 38 elements will returned the Start and End elements 0,35,36,37 
        ''' will only be set to when  vMode =  LutCalMode.Calc_TS_Start_End </param>
        ''' <param name="vKa">The Ka regression value</param>
        ''' <param name="vKb">The Kb regression value</param>
        ''' <param name="vKc">The Kc regression value</param>
        ''' <param name="vKd">The Kd regression value</param>
        ''' <param name="vMaxError">The Calculated Maximum error (from the 5 calibration 
        ''' points 1..5)</param>
        ''' <param name="vMode">Calulated from 5 raw data points, Good for Lut optimizations</param>
        Public Shared Sub CalLut(ByVal vSTpointArray() As STpointF, _
                         ByRef vLutItems() As STpoint, _
                         ByRef vKa As Double, _
                         ByRef vKb As Double, _
                         ByRef vKc As Double, _
                         ByRef vKd As Double, _
                         ByRef vMaxError As Double, _
                         ByVal vMode As LutCalMode)
            ' vLutItems and the four coefficients are ByRef, so the caller's array and variables
            ' are replaced by the results of Lut.CalLut.
            Lut.CalLut(vSTpointArray, vLutItems, vKa, vKb, vKc, vKd, vMaxError, vMode)
        End Sub

        ''' <summary>
        ''' Calculates the ADC input and temperature input set to the Points (with Key(s))
        ''' </summary>
        ''' <param name="vSIn">ADC input value array, The Key is set to the ´Lut item</param>
        ''' <param name="vTIn">Temperature input value array, The Key is set to the ´Lut item</param>
        ''' <param name="vSOut">ADC value array filled with Calculate LutItems</param>
        ''' <param name="vTOut">Temperature value array filled with Calculate LutItems</param>
        ''' <param name="vKa">The Ka regression value as a number</param>
        ''' <param name="vKb">The Kb regression value as a number</param>
        ''' <param name="vKc">The Kc regression value as a number</param>
        ''' <param name="vKd">The Kd regression value as a number</param>
        ''' <param name="vMaxError">The MaxError between Temperature in and the Calculated.
        ''' Value is only returned if a Double is used to While not Debug.IsMode </param>
        ''' <param name="vMode">Calulated from 5 raw data points, Good for Lut optimizations</param>
        Public Shared Sub CalLut(ByVal vSIn() As Double, _
                   ByVal vTIn() As Double, _
                   ByRef vSOut() As Integer, _
                   ByRef vTOut() As Integer, _
                   ByRef vKa As Double, _
                   ByRef vKb As Double, _
                   ByRef vKc As Double, _
                   ByRef vKd As Double, _
                   ByRef vMaxError As Double, _
                   ByVal vMode As LutCalMode)

            ' This overload takes the ADC and temperature samples as separate arrays. The integer
            ' output arrays and the coefficients come back through ByRef.
            Lut.CalLut(vSIn, vTIn, vSOut, vTOut, vKa, vKb, vKc, vKd, vMaxError, vMode)

        End Sub

        ''' <summary>
        ''' Calculates the ADC input and temperature input set to the Points (with Key(s))
        ''' </summary>
        ''' <param name="vSIn">ADC input value array, The Key is set to the ´Lut item</param>
        ''' <param name="vTIn">Temperature input value array, The Key is set to the ´Lut item</param>
        ''' <param name="vSOut">ADC value array filled with Calculate LutItems</param>
        ''' <param name="vTOut">Temperature value array filled with Calculate LutItems</param>
        ''' <param name="vMaxError">The MaxError between Temperature in and the Calculated.
        ''' Value is only returned if a Double is used to While not Debug.IsMode </param>
        ''' <param name="vMode">Calulated from 5 raw data points, Good for Lut optimizations</param>
        Public Shared Sub CalLut(ByVal vSIn() As Double, _
                  ByVal vTIn() As Double, _
                  ByRef vSOut() As Integer, _
                  ByRef vTOut() As Integer, _
                  ByRef vMaxError As Double, _
                  ByVal vMode As LutCalMode)

            ' This overload returns the tables and vMaxError only. Use the overload above when the
            ' Ka to Kd coefficients are needed as well.
            Lut.CalLut(vSIn, vTIn, vSOut, vTOut, vMaxError, vMode)

        End Sub

        ''' <summary>
        ''' Calculated ABCD values from 5 samples
        ''' </summary>
        ''' <param name="vSIn">The Extended ADC input samples </param>
        ''' <param name="vTIn">The Temperature samples</param>
        ''' <param name="vKa">The calculated ABCD value</param>
        ''' <param name="vKb">The calculated ABCD value</param>
        ''' <param name="vKc">The calculated ABCD value</param>
        ''' <param name="vKd">The calculated ABCD value</param>
        ''' <param name="vMaxError">The Maximal annexion error</param>
        ''' <returns>0 if ABCD is invalid or 1 if valid</returns>
        Public Shared Function CalABCD(ByVal vSIn() As Double, _
                               ByVal vTIn() As Double, _
                               ByRef vKa As Double, _
                               ByRef vKb As Double, _
                               ByRef vKc As Double, _
                               ByRef vKd As Double, _
                               ByRef vMaxError As Double) As Integer
            ' The coefficients and vMaxError reach the caller only through the ByRef arguments.
            ' Lut.CalABCD returns the accepted point count (it throws on bad samples), which maps
            ' to 1 for valid coefficients.
            Return If(Lut.CalABCD(vSIn, vTIn, vKa, vKb, vKc, vKd, vMaxError) > 0, 1, 0)
        End Function
#End Region

#Region "OldDevice"
        ''' <summary>
        ''' Indicates if a Device is an old device
        ''' </summary>
        ''' <param name="vDevice">The Device to evaluate</param>
        ''' <returns>True if a Device is an old device</returns>
        Public Shared Function GetFixed_OldDevice(ByVal vDevice As Devices) As Boolean
            ' The answer comes from OldDevice with no further checks added here.
            GetFixed_OldDevice = OldDevice.GetFixed_IsOldDevice(vDevice)
        End Function

#End Region

#Region "Temperature Functions"
        ''' <summary>
        ''' Translates the Temperature value (Kx10) to a readable string
        ''' </summary>
        ''' <param name="temperature">The Temperature Value</param>
        ''' <param name="unit">The Temperature Unit</param>
        ''' <returns>The String to display</returns>
        Public Shared Function FromTemperatureToText(ByVal temperature As String, _
                                                      ByVal unit As String) As String
            ' The format is fixed at "0.0", one decimal place. Use GetTemperatureToString when
            ' another format or message set is needed.
            FromTemperatureToText = Pyrometry.Temperature.FromTemperatureToText(temperature, unit, "0.0")
        End Function

        ''' <summary>
        ''' Translates and validates the Temperature value to a readable formated string
        ''' </summary>
        ''' <param name="value">The value to be evaluated and translated</param>
        ''' <param name="range">The range to validate against</param>
        ''' <param name="format">The String Format (optional). Duefult ToString("0.0")</param>
        ''' <param name="pilot">The pilot mmessage (Optional Default "PILT")</param>
        ''' <param name="empty">The empty mmessage (Optional Default "Empty")</param>
        ''' <param name="wait">The wait mmessage (Optional Default "WAIT...")</param>
        ''' <param name="err1">The Err1 mmessage (Optional Default "Err1")</param>
        ''' <param name="err2">The Err2 mmessage (Optional Default "Err2")</param>
        ''' <param name="range_msg">The out of range mmessage (Optional Default "Err Range")</param>
        ''' <param name="over">The Overflow mmessage (Optional Default "OVER")</param>
        ''' <param name="low">The Max Low mmessage (Optional Default "LOW")</param>
        ''' <returns>The Pre Formated text ready to show</returns>
        Public Shared Function GetTemperatureToString(ByVal value As String, _
                                                      ByVal range As Range, _
                                                      Optional ByVal returnFormat As String = "", _
                                                      Optional ByVal msgPILOT As String = "PILT", _
                                                      Optional ByVal msgEmpty As String = "Empty", _
                                                      Optional ByVal msgWAIT As String = "WAIT...", _
                                                      Optional ByVal msgErr1 As String = "Err1", _
                                                      Optional ByVal msgErr2 As String = "Err2", _
                                                      Optional ByVal msgErrRng As String = "Err Range", _
                                                      Optional ByVal msgOVER As String = "OVER", _
                                                      Optional ByVal msgLOW As String = "LOW", _
                                                      Optional ByVal msgPause As String = "Pause") As String
            ' An empty returnFormat is passed through unchanged; Temperature decides how to treat
            ' it. The message arguments let callers localise each status text.
            GetTemperatureToString = Temperature.GetTemperatureToString(value, range, returnFormat, msgPILOT, msgEmpty, msgWAIT, msgErr1, msgErr2, msgErrRng, msgOVER, msgLOW, msgPause)
        End Function

        ''' <summary>
        ''' Translates and validates the Temperature value to the TemperatureFlag enum
        ''' </summary>
        ''' <param name="value">The Value to evaluate</param>
        ''' <param name="range">The range to validate against </param>
        ''' <returns>Te matching TemperatureFlag</returns>
        Public Shared Function GetTemperatureFlag(ByVal value As String, _
                                                  ByVal range As Range) As TemperatureFlag
            ' This overload checks against range; the one below has no range to check.
            GetTemperatureFlag = Temperature.GetTemperatureFlag(value, range)
        End Function

        ''' <summary>
        ''' Translates and validates the Temperature value to the TemperatureFlag enum
        ''' </summary>
        ''' <param name="value">The Value to evaluate</param>
        ''' <returns>Te matching TemperatureFlag</returns>
        Public Shared Function GetTemperatureFlag(ByVal value As String) As TemperatureFlag
            ' This is the same as the overload above but without a range check.
            GetTemperatureFlag = Temperature.GetTemperatureFlag(value)
        End Function

        ''' <summary>
        ''' Translate and validates the Temperature value to the actual temperature integer
        ''' </summary>
        ''' <param name="value">The Value to Evaluate</param>
        ''' <param name="range">The Range validate against</param>
        ''' <returns>If Type is TemperatureFlag the coresponding Flag (2 to 8)</returns>
        Public Shared Function GetTemperature(ByVal value As String, _
                                              ByVal range As Range) As Integer
            ' The result is either a temperature or, for a status value, the matching flag code.
            ' Test it with IsFlag before using it as a temperature.
            GetTemperature = Temperature.GetTemperature(value, range)
        End Function

        ''' <summary>
        ''' Translate and validates the Temperature value to the actual temperature integer
        ''' </summary>
        ''' <param name="value">The Value to Evaluate</param>
        ''' <returns>If Type is TemperatureFlag the coresponding Flag (2 to 8)</returns>
        Public Shared Function GetTemperature(ByVal value As String) As Integer
            ' This is the same as the overload above but without a range check.
            GetTemperature = Temperature.GetTemperature(value)
        End Function

        ''' <summary>
        ''' Determine if the value is a TemperatureFlag
        ''' </summary>
        ''' <param name="value">The Value To evaluate</param>
        ''' <returns>True if the value is a TemperatureFlag </returns>
        Public Shared Function IsFlag(ByVal value As Single) As Boolean
            ' The Single and Integer overloads are chosen by the argument's static type. Pass the
            ' same type that GetTemperature produced.
            IsFlag = Temperature.IsFlag(value)
        End Function

        ''' <summary>
        ''' Determine if the value is a TemperatureFlag
        ''' </summary>
        ''' <param name="value">The Value To evaluate</param>
        ''' <returns>True if the value is a TemperatureFlag </returns>
        Public Shared Function IsFlag(ByVal value As Integer) As Boolean
            ' This is the Integer counterpart of the overload above.
            IsFlag = Temperature.IsFlag(value)
        End Function

#End Region

#Region "Thermostat Functions"
        ''' <summary>
        ''' Get the Pyrometer Comand for reading the Presence of Thermostat
        ''' </summary>
        ''' <param name="vDevice">The Used Pyrometer Device Thermostat</param>
        ''' <returns>The Command Presence of Thermostat</returns>
        ''' <remarks>Devices Specific</remarks>
        Public Shared Function GetCMD_Read_Thermostat_Available(ByVal vDevice As Devices) As String
            GetCMD_Read_Thermostat_Available = Thermostat.GetCMD_Read_Thermostat_Available(vDevice)
        End Function

        ''' <summary>
        ''' Get the Result Value of Thermostat in or not Present
        ''' or Thermostat
        ''' </summary>
        ''' <param name="vDevice">The Used Pyrometer Device Thermostat</param>
        ''' <param name="vAnswer">The string answer to evaluate </param>
        ''' <returns>The value of Thermostat</returns>
        ''' <remarks>Devices Specific</remarks>
        Public Shared Function Getvalue_Thermostat_Available(ByVal vDevice As Devices, _
                                             ByVal vAnswer As String) As String
            Getvalue_Thermostat_Available = Thermostat.Getvalue_Thermostat_Available(vDevice, vAnswer)

        End Function
#End Region

#Region "Unit Functions"
        ''' <summary>
        ''' Get the Celsius value to Fahrenheit
        ''' </summary>
        ''' <param name="Tf">The Fahrenheit value</param>
        ''' <returns>The Celsuis value</returns>
        Public Shared Function GetC(ByVal Tf As Single) As Single
            ' The parameter is Fahrenheit and the result is Celsius, both as Single.
            GetC = Unit.GetC(Tf)
        End Function

        ''' <summary>
        ''' Get the Fahrenheit value to Celsius
        ''' </summary>
        ''' <param name="Tc">The Celcius value</param>
        ''' <returns>The Fahrenheit value</returns>
        Public Shared Function GetF(ByVal Tc As Single) As Single
            ' The parameter is Celsius and the result is Fahrenheit, both as Single. GetMaxMin in
            ' i12HeaderData uses this for Fahrenheit channels.
            GetF = Unit.GetF(Tc)
        End Function

        Public Shared Function GetEnumFromUnit(ByVal value As String) As TempUnit
            ' This maps a unit text to TempUnit; GetUnitFromEnum maps it back.
            GetEnumFromUnit = Unit.GetEnumFromUnit(value)
        End Function
        Public Shared Function GetCF(ByVal T As Single, _
                          ByVal vTempNewUnit As TempUnit) As Single
            ' This converts T into vTempNewUnit.
            GetCF = Unit.GetCF(T, vTempNewUnit)
        End Function
        Public Shared Function GetUnitFromEnum(ByVal value As TempUnit) As String
            ' This is the reverse of GetEnumFromUnit.
            GetUnitFromEnum = Unit.GetUnitFromEnum(value)
        End Function
#End Region

#Region "mA-simulation Functions"
        ''' <summary>
        ''' Get from the available Pyrometer the support of mA simulation
        ''' </summary>
        ''' <param name="vDevice">The Pyrometer Device</param>
        ''' <returns>A boolian to indicate if the mA simulation is supported</returns>
        ''' <remarks>Devices Specific</remarks>
        Public Shared Function GetFixed_mAsimulationMode_Supported(ByVal vDevice As Devices) As Boolean
            ' Support is fixed per device type, not read from the instrument.
            GetFixed_mAsimulationMode_Supported = mAsimulation.GetFixed_mAsimulationMode_Supported(vDevice)
        End Function

        ''' <summary>
        ''' Get the Devices (Pyrometer) Or (Base) Number of Output channels
        ''' </summary>
        ''' <param name="vDevice">The Pyrometer Device</param>
        ''' <returns>The Devices (Pyrometer) Or (Base) Number of Output channels</returns>
        Public Shared Function GetFixed_mAsimulation_ChannelCount(ByVal vDevice As Devices) As Integer
            ' Channel numbers passed to the channel methods below start at 1 and should not exceed
            ' this count.
            GetFixed_mAsimulation_ChannelCount = mAsimulation.GetFixed_mAsimulation_ChannelCount(vDevice)
        End Function

        ''' <summary>
        ''' Get from the available Pyrometer the support of a Channnel number
        ''' </summary>
        ''' <param name="vDevice">The Pyrometer Device</param>
        ''' <param name="vChannelNumber">The n-th Channel</param>
        ''' <returns>A boolian to indicate if the mA simulation is supported for 
        ''' the n-th Channel</returns>
        Public Shared Function GetFixed_mAsimulation_ChannelSupported(ByVal vDevice As Devices, _
                                                                      ByVal vChannelNumber As Integer) As Boolean
            ' Check this before building read or write commands for vChannelNumber.
            GetFixed_mAsimulation_ChannelSupported = mAsimulation.GetFixed_mAsimulation_ChannelSupported(vDevice, vChannelNumber)
        End Function

        ''' <summary>
        ''' Indicates which calibration values to use
        ''' </summary>
        ''' <param name="vDevice">The Pyrometer Device</param>
        ''' <param name="vOrderNumber">The Ordernumber</param>
        ''' <param name="v20mA">The 20 mA temperature</param>
        ''' <param name="vThermostatAvailable">The indicator if a thermostat is available 
        ''' ,in the case of the AF10 it also influences the ADC Precision</param>
        ''' <returns>An AdcBitType value </returns>
        Public Shared Function GetFixed_mAsimulation_AdcBitType(ByVal vDevice As Devices, _
                                                                ByVal vOrderNumber As String, _
                                                                ByVal v20mA As Integer, _
                                                                ByVal vThermostatAvailable As Boolean) As AdcBitType
            ' For the AF10, vThermostatAvailable also affects the ADC precision, so pass the value
            ' read from the device.
            GetFixed_mAsimulation_AdcBitType = mAsimulation.GetFixed_mAsimulation_AdcBitType(vDevice, vOrderNumber, v20mA, vThermostatAvailable)
        End Function

        ''' <summary>
        ''' Get the Pyrometer Comand for Activating the mA simulation Mode
        ''' </summary>
        ''' <param name="vDevice">The Pyrometer Device</param>
        ''' <returns>The command for activating the mA simulation Mode</returns>
        ''' <remarks>Devices Specific</remarks>
        Public Shared Function GetCMD_mAsimulationMode_On(ByVal vDevice As Devices) As String
            ' This gives the command that switches the simulation on for the device.
            GetCMD_mAsimulationMode_On = mAsimulation.GetCMD_mAsimulationMode_On(vDevice)
        End Function

        ''' <summary>
        ''' Get the Pyrometer Comand for closing the mA simulation Mode
        ''' </summary>
        ''' <param name="vDevice">The Pyrometer Device</param>
        ''' <param name="vChannelNumber">The n-th Channel </param>
        ''' <returns>The Command for closing the mA simulation Mode</returns>
        ''' <remarks>Devices Specific</remarks>
        Public Shared Function GetCMD_mAsimulationMode_Off(ByVal vDevice As Devices, _
                                                           Optional ByVal vChannelNumber As Integer = 1) As String
            GetCMD_mAsimulationMode_Off = mAsimulation.GetCMD_mAsimulationMode_Off(vDevice)
        End Function

        ''' <summary>
        ''' Get the Pyrometer Command for Reading the mA simulation Calibrated Value @ 00.00mA
        ''' </summary>
        ''' <param name="vDevice">The Pyrometer Device</param>
        ''' <param name="vChannelNumber">The n-th Channel </param>
        ''' <returns>The Command for reading from the Pyrometer the mA simulation 
        ''' Calibrated Value @ 00.00mA</returns>
        ''' <remarks>Devices Specific</remarks>
        Public Shared Function GetCMD_Read_mAsimulation_Calibrated00mA(ByVal vDevice As Devices, _
                                                                       Optional ByVal vChannelNumber As Integer = 1) As String
            ' Channels start at 1, which is also the default.
            GetCMD_Read_mAsimulation_Calibrated00mA = mAsimulation.GetCMD_Read_mAsimulation_Calibrated00mA(vDevice, vChannelNumber)

        End Function

        ''' <summary>
        '''  Get the Pyrometer Command for Reading the mA simulation Calibrated Value @ 04.00mA
        ''' </summary>
        ''' <param name="vDevice">The Pyrometer Device</param>
        ''' <param name="vChannelNumber">The n-th Channel</param>
        ''' <returns>The Command for reading from the Pyrometer the mA simulation 
        ''' Calibrated Value @ 04.00mA</returns>
        ''' <remarks>Devices Specific</remarks>
        Public Shared Function GetCMD_Read_mAsimulation_Calibrated04mA(ByVal vDevice As Devices, _
                                                                       Optional ByVal vChannelNumber As Integer = 1) As String
            ' Channels start at 1, which is also the default.
            GetCMD_Read_mAsimulation_Calibrated04mA = mAsimulation.GetCMD_Read_mAsimulation_Calibrated04mA(vDevice, vChannelNumber)

        End Function

        ''' <summary>
        '''  Get the Pyrometer Command for Reading the mA simulation Calibrated Value @ 20.00mA
        ''' </summary>
        ''' <param name="vDevice">The Pyrometer Device</param>
        ''' <param name="vChannelNumber">The n-th Channel</param>
        ''' <returns>The Command for reading from the Pyrometer the mA simulation 
        ''' Calibrated Value @ 20.00mA</returns>
        ''' <remarks>Devices Specific</remarks>
        Public Shared Function GetCMD_Read_mAsimulation_Calibrated20mA(ByVal vDevice As Devices, _
                                                                       Optional ByVal vChannelNumber As Integer = 1) As String
            ' Channels start at 1, which is also the default.
            GetCMD_Read_mAsimulation_Calibrated20mA = mAsimulation.GetCMD_Read_mAsimulation_Calibrated20mA(vDevice, vChannelNumber)

        End Function

        ''' <summary>
        '''  Get the Pyrometer Command for Reading From the Pyrometer the mA-simulation Value
        ''' </summary>
        ''' <param name="vDevice">The Pyrometer Device</param>
        ''' <param name="vChannelNumber">The n-th Channel</param>
        ''' <returns>The Command for reading from the Pyrometer the   mA-simulation Value</returns>
        ''' <remarks>Devices Specific</remarks>
        Public Shared Function GetCMD_Write_mAsimulation_Value(ByVal vDevice As Devices, _
                                                                        Optional ByVal vChannelNumber As Integer = 1) As String
            ' Channels start at 1, which is also the default.
            GetCMD_Write_mAsimulation_Value = mAsimulation.GetCMD_Write_mAsimulation_Value(vDevice, vChannelNumber)

        End Function

        ''' <summary>
        '''  Get the Pyrometer Command for Reading To the Pyrometer the mA-simulation Value
        ''' </summary>
        ''' <param name="vDevice">The Pyrometer Device</param>
        ''' <param name="vChannelNumber">The n-th Channel</param>
        ''' <returns>The Command for writing To the Pyrometer the mA-simulation Value</returns>
        ''' <remarks>Devices Specific</remarks>
        Public Shared Function GetCMD_Read_mAsimulation_Value(ByVal vDevice As Devices, _
                                                                       Optional ByVal vChannelNumber As Integer = 1) As String
            ' Channels start at 1, which is also the default.
            GetCMD_Read_mAsimulation_Value = mAsimulation.GetCMD_Read_mAsimulation_Value(vDevice, vChannelNumber)

        End Function

        ''' <summary>
        ''' Get the Value for Calibrated Value @ 00.00mA
        ''' </summary>
        ''' <param name="vDevice">The Pyrometer Device</param>
        ''' <param name="vChannelNumber">The n-th Channel</param>
        ''' <param name="vAnswer">The Answer to evaluate</param>
        ''' <returns>The Result of Calibrated Value @ 00.00mA</returns>
        ''' <remarks>Devices Specific</remarks>
        Public Shared Function Getvalue_mAsimulation_Calibrated00mA(ByVal vDevice As Devices, _
                                                                    ByVal channelNumber As Integer, _
                                                                    ByVal vAnswer As String) As String
            ' Use the same device and channel that built the matching read command.
            Getvalue_mAsimulation_Calibrated00mA = mAsimulation.Getvalue_mAsimulation_Calibrated00mA(vDevice, channelNumber, vAnswer)

        End Function

        ''' <summary>
        ''' Get the Value for Calibrated Value @ 04.00mA
        ''' </summary>
        ''' <param name="vAnswer">The Answer to evaluate</param>
        ''' <param name="vDevice">The Pyrometer Device</param>
        ''' <param name="v0mA">The Calibrated Value @ 00.00mA</param>
        ''' <param name="v20mA">The Calibrated Value @ 20.00mA</param>
        ''' <param name="channelNumber">The device Channel to read</param>
        ''' <returns>The Getvalue for Calibrated Value @ 20.00mA</returns>
        ''' <remarks>Devices Specific</remarks>
        Public Shared Function Getvalue_mAsimulation_Calibrated04mA(ByVal vDevice As Devices, _
                                                                    ByVal channelNumber As Integer, _
                                                                    ByVal vAnswer As String, _
                                                                    ByVal v0mA As Integer, _
                                                                    ByRef v20mA As Integer) As String
            ' v20mA is ByRef, so mAsimulation can replace the caller's value. Pass a variable that
            ' may change.
            Getvalue_mAsimulation_Calibrated04mA = mAsimulation.Getvalue_mAsimulation_Calibrated04mA(vDevice, channelNumber, vAnswer, v0mA, v20mA)

        End Function

        ''' <summary>
        ''' Get the Value for Calibrated Value @ 20.00mA
        ''' </summary>
        ''' <param name="vDevice">The Pyrometer Device</param>
        ''' <param name="channelNumber">The device Channel to read</param>
        ''' <param name="vAnswer">The Answer to evaluate</param>
        ''' <returns>The Getvalue for Calibrated Value @ 20.00mA</returns>
        ''' <remarks>Devices Specific</remarks>
        Public Shared Function Getvalue_mAsimulation_Calibrated20mA(ByVal vDevice As Devices, _
                                                                    ByVal channelNumber As Integer, _
                                                                    ByVal vAnswer As String) As String
            ' Use the same device and channel that built the matching read command.
            Getvalue_mAsimulation_Calibrated20mA = mAsimulation.Getvalue_mAsimulation_Calibrated20mA(vDevice, channelNumber, vAnswer)

        End Function

        ''' <summary>
        '''  Get the actual value  Value to the mA-simulation
        ''' </summary>
        ''' <param name="vDevice">The Pyrometer Device</param>
        ''' <param name="channelNumber">The device Channel to read</param>
        ''' <param name="vAnswer">The Answer to evaluate</param>
        ''' <returns>>The actual mA simulation Value</returns>
        ''' <remarks>Devices Specific</remarks>
        Public Shared Function Getvalue_mAsimulation_value(ByVal vDevice As Devices, _
                                                           ByVal channelNumber As Integer, _
                                                           ByVal vAnswer As String) As String
            ' Use the same device and channel that built the matching read command.
            Getvalue_mAsimulation_value = mAsimulation.Getvalue_mAsimulation_value(vDevice, channelNumber, vAnswer)

        End Function

        ''' <summary>
        ''' Get the Pyrometer Command for Reading  the Status of the Keyboard (Locked/unLocked)
        ''' </summary>
        ''' <param name="device">The Pyrometer Device</param>
        ''' <returns>the Pyrometer Command for Reading the 
        ''' status of the Keyboard (Locked/unLocked</returns>
        Public Shared Function GetCMD_mAsimulation_Keyboard_Read_status(ByVal device As Devices) As String
            GetCMD_mAsimulation_Keyboard_Read_status = mAsimulation.GetCMD_mAsimulation_Keyboard_Read_status(device)

        End Function

        ''' <summary>
        ''' Get the Pyrometer Command for Writing the Keyboard Lock State
        ''' </summary>
        ''' <param name="device">The Devices (Pyrometer)</param>
        ''' <returns>Return the Pyrometer Command to write to the device to 
        ''' lock the Keyboard</returns>
        Public Shared Function GetCMD_mAsimulation_Keyboard_Write_Lock(ByVal device As Devices) As String
            GetCMD_mAsimulation_Keyboard_Write_Lock = mAsimulation.GetCMD_mAsimulation_Keyboard_Write_Lock(device)
        End Function

        ''' <summary>
        ''' Get the Pyrometer Command for Writing the Keyboard UnLock State
        ''' </summary>
        ''' <param name="device">Devices (Pyrometer) </param>
        ''' <returns>Return the Pyrometer Command to write to the device to 
        ''' unlock the Keyboard</returns>
        Public Shared Function GetCMD_mAsimulation_Keyboard_Write_Unlock(ByVal device As Devices) As String
            GetCMD_mAsimulation_Keyboard_Write_Unlock = mAsimulation.GetCMD_mAsimulation_Keyboard_Write_Unlock(device)

        End Function

        ''' <summary>
        ''' Get the value of the status of the Keyboard (Locked/unLocked)
        ''' </summary>
        ''' <param name="device">The Pyrometer device</param>
        ''' <param name="answer">The answer to evaluate</param>
        ''' <returns>the value of the status of the Keyboard (Locked/unLocked)</returns>
        Public Shared Function Getvalue_mAsimulation_KeyboardStatus(ByVal device As Devices, _
                                                ByVal answer As String) As Boolean
            ' The reply is reduced to a Boolean, the locked or unlocked state.
            Getvalue_mAsimulation_KeyboardStatus = mAsimulation.Getvalue_mAsimulation_KeyboardStatus(device, answer)

        End Function

#End Region

    End Class

End Namespace
