' Supplies, per device and channel, the command strings and value conversions for the mAsimulation
' feature: whether a channel supports it, which ADC width applies, which commands switch the mode
' and the keyboard lock, and which commands read the calibration points or write the value. All
' members are Shared and keep no state, so callers pair them: a GetCMD_ method yields the text to
' send for a device and channel, and the matching Getvalue_ method turns the device's hex answer
' into a decimal string. An empty command string marks a combination with nothing to send, and the
' converters return fixed defaults when the answer is empty. Devices that
' Basics.GetFixed_OldDevice flags take a separate command set in several methods.
Option Explicit On

Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.Structures


Namespace Classes.Pyrometry

    ''' <summary>
    ''' The class holds only Shared lookup methods. DebuggerDisplay shows its ToString in the
    ''' debugger, and ExpandableObjectConverter lets a property grid expand it.
    ''' </summary>
    <DebuggerDisplay("{ToString}"), System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    Public Class mAsimulation

        ''' <summary>
        ''' Returns True whatever the device, so the support checks at the top of the methods below
        ''' always fall through to their per-device Select Case.
        ''' </summary>
        Public Shared Function GetFixed_mAsimulationMode_Supported(ByVal vDevice As Devices) As Boolean

            Return True

        End Function


        ''' <summary>
        ''' Pulsar4advanced, T_400 and Pulsar4Simple report two channels and every other device
        ''' reports one. ChannelSupported can still reject one of these numbered channels.
        ''' </summary>
        Public Shared Function GetFixed_mAsimulation_ChannelCount(ByVal vDevice As Devices) As Integer

            If GetFixed_mAsimulationMode_Supported(vDevice) = False Then
                Return 0
            End If

            ' The device groups here must stay the same as the groups in
            ' GetFixed_mAsimulation_ChannelSupported and the channel-aware command methods, or
            ' callers will loop over channels that have no command.
            Select Case vDevice

                Case Devices.Pulsar4advanced, Devices.T_400, Devices.Pulsar4Simple
                    Return 2

                Case Else
                    Return 1

            End Select

        End Function


        ''' <summary>
        ''' Channel numbers start at 1. A number outside the device's count, such as 0 or 3, returns
        ''' False.
        ''' </summary>
        Public Shared Function GetFixed_mAsimulation_ChannelSupported(ByVal vDevice As Devices, _
                                                                      ByVal vChannelNumber As Integer) As Boolean

            If GetFixed_mAsimulationMode_Supported(vDevice) = False Then
                Return False
            End If

            Select Case vDevice

                Case Devices.Pulsar4advanced, Devices.T_400, Devices.Pulsar4Simple
                    If vChannelNumber = 1 OrElse vChannelNumber = 2 Then
                        ' Pulsar4advanced counts two channels but only channel 2 is usable, so
                        ' (Pulsar4advanced, 1) returns False while (T_400, 1) and (Pulsar4Simple,
                        ' 1) return True.
                        If vDevice = Devices.Pulsar4advanced AndAlso vChannelNumber = 1 Then
                            Return False
                        Else
                            Return True
                        End If
                    Else
                        Return False
                    End If

                Case Else
                    If vChannelNumber = 1 Then
                        Return True
                    Else
                        Return False
                    End If

            End Select

        End Function

        ''' <summary>
        ''' Picks the ADC resolution that the simulated value is expressed in. retVal True means
        ''' 16-bit and False means 12-bit, and the choice is turned into the enum only at the end.
        ''' </summary>
        Public Shared Function GetFixed_mAsimulation_AdcBitType(ByVal vDevice As Devices, _
                                                                ByVal vOrderNumber As String, _
                                                                ByVal v20mA As Integer, _
                                                                ByVal vThermostatAvailable As Boolean) As AdcBitType

            Dim retVal As Boolean = False

            If GetFixed_mAsimulationMode_Supported(vDevice) = False Then
                retVal = False

            Else
                Select Case vDevice
                    Case Devices.Pulsar4advanced, Devices.Pulsar4Simple
                        retVal = True

                    Case Devices.ISR6, Devices.IS6_IGA6, Devices.IGA6µ23

                        ' An ISR6 with a thermostat is always 16-bit. The other devices in this
                        ' group are judged by their 20 mA value: 4095 is the largest 12-bit count,
                        ' so v20mA = 4096 gives x16Bit and v20mA = 4000 gives x12Bit.
                        If vDevice = Devices.ISR6 AndAlso vThermostatAvailable Then
                            retVal = True
                        Else
                            retVal = v20mA > 4095
                        End If


                    Case Devices.IGA_140µ23
                        retVal = True
                    Case "07"
                        ' The order number is parsed as hexadecimal with Val, and only one exact
                        ' value selects 16-bit. Any other order number, or one that does not
                        ' parse, gives 12-bit.
                        retVal = Val("&h" & vOrderNumber) = 3840770
                    Case Else
                        retVal = False

                End Select


            End If

            If retVal Then
                Return AdcBitType.x16Bit
            Else
                Return AdcBitType.x12Bit
            End If

        End Function

        ''' <summary>
        ''' Newer devices enter the mode through the calibration-start command of Basics. Old
        ''' devices get an empty string, meaning there is no command to send to switch the mode on.
        ''' </summary>
        Public Shared Function GetCMD_mAsimulationMode_On(ByVal vDevice As Devices) As String

            If Basics.GetFixed_OldDevice(vDevice) Then
                Return String.Empty
            Else
                Return Basics.GetCMD_Mode_CalibrationStart(vDevice)
            End If


        End Function


        ''' <summary>
        ''' Old devices leave the mode with "re". Newer devices use the calibration-end command,
        ''' which pairs with the calibration-start command sent by GetCMD_mAsimulationMode_On.
        ''' </summary>
        Public Shared Function GetCMD_mAsimulationMode_Off(ByVal vDevice As Devices) As String

            If Basics.GetFixed_OldDevice(vDevice) Then
                Return "re"
            Else
                Return Basics.GetCMD_Mode_CalibrationEnd(vDevice)
            End If

        End Function

        ''' <summary>
        ''' Only the two Pulsar 4 variants have keyboard lock commands. For every other device the
        ''' read, lock and unlock methods return an empty string, meaning nothing is sent.
        ''' </summary>
        Public Shared Function GetCMD_mAsimulation_Keyboard_Read_status(ByVal device As Devices) As String

            Select Case device
                Case Devices.Pulsar4advanced, Devices.Pulsar4Simple
                    Return "lk"

                Case Else
                    Return ""

            End Select


        End Function

        Public Shared Function GetCMD_mAsimulation_Keyboard_Write_Lock(ByVal device As Devices) As String

            Select Case device
                Case Devices.Pulsar4advanced, Devices.Pulsar4Simple
                    Return "lk1"

                Case Else
                    Return ""

            End Select


        End Function

        Public Shared Function GetCMD_mAsimulation_Keyboard_Write_Unlock(ByVal device As Devices) As String

            Select Case device
                Case Devices.Pulsar4advanced, Devices.Pulsar4Simple
                    Return "lk0"

                Case Else
                    Return ""

            End Select


        End Function

        ''' <summary>
        ''' Parses the answer to the "lk" read command. It returns True only for the Pulsar 4
        ''' devices when the answer's numeric value is odd within 0 to 3, so "1" or "3" gives True
        ''' and "0" or "2" gives False.
        ''' </summary>
        Public Shared Function Getvalue_mAsimulation_KeyboardStatus(ByVal device As Devices, ByVal answer As String) As Boolean

            Select Case device
                Case Devices.Pulsar4advanced, Devices.Pulsar4Simple
                    ' An empty answer, or one longer than two characters, is treated as unlocked
                    ' rather than parsed.
                    If String.IsNullOrEmpty(answer) Then
                        Return False

                    ElseIf answer.Length > 2 Then
                        Return False

                    Else
                        ' Val reads only the leading number, so a non-numeric answer such as "x"
                        ' becomes 0 and returns False. A two-digit answer outside 0 to 3, such as
                        ' "12", throws NotImplementedException, so callers must be ready for that
                        ' exception.
                        Select Case Val(answer)
                            Case 0, 2
                                Return False

                            Case 1, 3
                                Return True

                            Case Else
                                Throw New NotImplementedException

                        End Select

                    End If

                Case Else
                    Return False

            End Select


        End Function

#Region "calibrated mAsimulation"

        ''' <summary>
        ''' Returns the read command for the stored 0 mA calibration point. The 04mA and 20mA
        ''' methods below follow the same device and channel layout, and their answers go to the
        ''' matching Getvalue_mAsimulation_Calibrated method.
        ''' </summary>
        Public Shared Function GetCMD_Read_mAsimulation_Calibrated00mA(ByVal vDevice As Devices, Optional ByVal vChannelNumber As Integer = 1) As String

            If Basics.GetFixed_OldDevice(vDevice) Then
                Return "eýr0E"

            Else
                Select Case vDevice
                    Case Devices.ISR6, Devices.IS6_IGA6, Devices.IGA6µ23
                        Return "RD01146C"

                    Case Devices.IGA_320µ23, Devices.IGA_140µ23, Devices.IS_IGA_320, Devices.IN6µ78, Devices.ISR320
                        Return "RD01E019"

                    Case Devices.IN2000
                        Return ""

                    Case Devices.PI6000, Devices.PI6000N
                        Return "LE02001F"
                    ' For the Pulsar 4 devices only channel 2 has a read command. Channel 1 throws
                    ' for Pulsar4advanced, which has no usable channel 1, and returns an empty
                    ' string for Pulsar4Simple. Any other channel number also returns an empty
                    ' string.
                    Case Devices.Pulsar4advanced, Devices.Pulsar4Simple
                        Select Case vChannelNumber
                            Case 1
                                Select Case vDevice
                                    Case Devices.Pulsar4advanced
                                        Throw New NotImplementedException
                                    Case Devices.Pulsar4Simple
                                        Return ""
                                End Select
                            Case 2
                                Return "RD011493"
                        End Select
                        Return ""

                    ' T_400 reads a different address for each of its two channels, and its
                    ' channel 1 command matches the one used by the IGA_320 group.
                    Case Devices.T_400
                        Select Case vChannelNumber
                            Case 1
                                Return "RD01E019"
                            Case 2
                                Return "RD01E010"
                        End Select
                        Return ""

                    Case "70"
                        Return "LE02320233"

                    Case Else
                        Return "LE02032C"

                End Select

            End If

        End Function

        ''' <summary>
        ''' Old devices, PI6000 and PI6000N have no 4 mA read command.
        ''' Getvalue_mAsimulation_Calibrated04mA covers the empty answer, and for old devices it
        ''' derives the 4 mA point from the 0 mA and 20 mA values.
        ''' </summary>
        Public Shared Function GetCMD_Read_mAsimulation_Calibrated04mA(ByVal vDevice As Devices, Optional ByVal vChannelNumber As Integer = 1) As String

            If Basics.GetFixed_OldDevice(vDevice) Then
                Return String.Empty

            Else
                Select Case vDevice
                    Case Devices.ISR6, Devices.IS6_IGA6, Devices.IGA6µ23
                        Return "RD01146D"

                    Case Devices.IGA_320µ23, Devices.IGA_140µ23, Devices.IS_IGA_320, Devices.IN6µ78, Devices.ISR320
                        Return "RD01E01A"

                    Case Devices.IN2000
                        Return "LE0200B2"

                    Case Devices.PI6000, Devices.PI6000N
                        Return String.Empty
                    ' The channel handling matches the 0 mA method, except that an unlisted
                    ' channel number returns an empty string directly in the inner Case Else.
                    Case Devices.Pulsar4advanced, Devices.Pulsar4Simple
                        Select Case vChannelNumber
                            Case 1
                                Select Case vDevice
                                    Case Devices.Pulsar4advanced
                                        Throw New NotImplementedException
                                    Case Devices.Pulsar4Simple
                                        Return ""
                                End Select
                            Case 2
                                Return "RD011494"
                            Case Else
                                Return ""
                        End Select
                        Return ""


                    Case Devices.T_400
                        Select Case vChannelNumber
                            Case 1
                                Return "RD01E01A"
                            Case 2
                                Return "RD01E01E"
                            Case Else
                                Return String.Empty
                        End Select

                    Case "70"
                        Return "LE022E022F"

                    Case Else
                        Return "LE02032E"

                End Select


            End If


        End Function

        ''' <summary>
        ''' Same layout as the 0 mA and 4 mA methods. Old devices again get a dedicated command
        ''' here, unlike the 4 mA case.
        ''' </summary>
        Public Shared Function GetCMD_Read_mAsimulation_Calibrated20mA(ByVal vDevice As Devices, Optional ByVal vChannelNumber As Integer = 1) As String

            If Basics.GetFixed_OldDevice(vDevice) Then
                Return "eýr0F"

            Else
                Select Case vDevice
                    Case Devices.ISR6, Devices.IS6_IGA6, Devices.IGA6µ23
                        Return "RD01146E"

                    Case Devices.IGA_320µ23, Devices.IGA_140µ23, Devices.IS_IGA_320, Devices.IN6µ78, Devices.ISR320
                        Return "RD01E01B"

                    Case Devices.IN2000
                        Return "LE0200B4"

                    Case Devices.PI6000, Devices.PI6000N
                        Return "LE020023"
                    Case Devices.Pulsar4advanced, Devices.Pulsar4Simple
                        Select Case vChannelNumber
                            Case 1
                                Select Case vDevice
                                    Case Devices.Pulsar4advanced
                                        Throw New NotImplementedException
                                    Case Devices.Pulsar4Simple
                                        Return ""
                                End Select
                            Case 2
                                Return "RD011495"
                            Case Else
                                Return String.Empty
                        End Select
                        Return ""


                    Case Devices.T_400
                        Select Case vChannelNumber
                            Case 1
                                Return "RD01E01B"
                            Case 2
                                Return "RD01E01F"
                            Case Else
                                Return ""
                        End Select

                    Case "70"
                        Return "LE02300231"

                    Case Else
                        Return "LE020330"

                End Select


            End If


        End Function

#End Region

#Region "write mAsimulation in current mode"

        ''' <summary>
        ''' Returns the command that writes the simulated value for a device and channel. When no
        ''' branch below matches, the result is "KD".
        ''' </summary>
        Public Shared Function GetCMD_Write_mAsimulation_Value(ByVal vDevice As Devices, Optional ByVal vChannelNumber As Integer = 1) As String

            Select Case vDevice

                Case "50", "51", "52", "53", "54", "55", "57", "97", "98"
                    Return "mz"

                Case "32"
                    Return "ka"

                ' The Pulsar 4 devices and T_400 write channel 1 with "KV2" and channel 2 with
                ' "KV3". Any other channel number on those devices drops out of the inner Select
                ' Case and reaches the "KD" return. The remaining devices in this group always use
                ' "KV2".
                Case Devices.ISR6, Devices.IS6_IGA6, Devices.IGA6µ23, Devices.IGA_320µ23, Devices.IGA_140µ23, Devices.IS_IGA_320, Devices.IN2000, Devices.IN_6_PL2_plus, Devices.IN6µ78, Devices.ISR320, Devices.Pulsar4advanced, Devices.Pulsar4Simple, Devices.T_400
                    Select Case vDevice
                        Case Devices.Pulsar4advanced, Devices.T_400, Devices.Pulsar4Simple
                            Select Case vChannelNumber
                                Case 1
                                    Return "KV2"
                                Case 2
                                    Return "KV3"
                                Case Else
                                    'nop
                            End Select
                        Case Else
                            Return "KV2"
                    End Select

                    Return "KD"

                Case "70"
                    Return "KD"
                Case Else
                    Return "KD"
            End Select

        End Function

        ''' <summary>
        ''' A read-back command exists only for the Pulsar 4 devices, using the same "KV2" and "KV3"
        ''' per channel as the write command. Every other device or channel gets an empty string.
        ''' </summary>
        Public Shared Function GetCMD_Read_mAsimulation_Value(ByVal vDevice As Devices, Optional ByVal vChannelNumber As Integer = 1) As String

            Select Case vDevice
                Case Devices.Pulsar4advanced, Devices.Pulsar4Simple
                    Select Case vChannelNumber
                        Case 1
                            Return "KV2"
                        Case 2
                            Return "KV3"
                        Case Else
                            'nop
                    End Select
                Case Else
                    'nop
            End Select

            Return ""
        End Function

#End Region

#Region "answer Value conversion"

        ''' <summary>
        ''' Converts the hex answer of the 0 mA read into a decimal string. For example "0FFF" gives
        ''' "4095".
        ''' </summary>
        Public Shared Function Getvalue_mAsimulation_Calibrated00mA(ByVal vDevice As Devices, _
                                                                    ByVal channelNumber As Integer, _
                                                                    ByVal vAnswer As String) As String

            If String.IsNullOrEmpty(vAnswer) Then

                ' Every path for an empty answer returns "0", including the Integer 0 on the
                ' Pulsar4Simple channel 1 path, which is converted to the String return type.
                Select Case vDevice
                    Case Devices.Pulsar4advanced
                        'nop
                    Case Devices.Pulsar4Simple
                        Select Case channelNumber
                            Case 2
                                'nop
                            Case 1
                                Return 0
                        End Select

                End Select

                Return "0"

            Else
                ' Val with the "&H" prefix reads the answer as hexadecimal and stops at the first
                ' character that is not a hex digit.
                Return CStr(Val("&H" & vAnswer))

            End If


        End Function
        ''' <summary>
        ''' Converts the 4 mA answer. v0mA and v20mA are used only when the answer is empty on an
        ''' old device, which has no 4 mA read command.
        ''' </summary>
        Public Shared Function Getvalue_mAsimulation_Calibrated04mA(ByVal vDevice As Devices, _
                                                                    ByVal channelNumber As Integer, _
                                                                    ByVal vAnswer As String, _
                                                                    ByVal v0mA As Integer, _
                                                                    ByVal v20mA As Integer) As String

            If String.IsNullOrEmpty(vAnswer) Then
                If Basics.GetFixed_OldDevice(vDevice) Then

                    Dim return04mA As Integer

                    'berechnen mit 0mA /20mA
                    return04mA = CInt(New LinearEq().GetY(4, New Range(0, 20), New Range(v0mA, v20mA)))

                    ' A negative result is clamped to 0 so the calibration point is never below
                    ' zero.
                    If return04mA < 0 Then
                        return04mA = 0
                    End If

                    Return return04mA


                Else
                    Select Case vDevice
                        Case Devices.Pulsar4advanced
                            'nop
                        Case Devices.Pulsar4Simple
                            Select Case channelNumber
                                Case 2
                                    'nop
                                Case 1
                                    ' Pulsar4Simple channel 1 has no read command, so a fixed
                                    ' 10923 is returned as the string "10923". The 20 mA method
                                    ' does the same with 54613.
                                    Return 10923
                            End Select

                    End Select

                    Return "0"
                End If

            Else
                ' A non-empty answer is parsed the same way as the 0 mA answer.
                Return Getvalue_mAsimulation_Calibrated00mA(vDevice, channelNumber, vAnswer)

            End If


        End Function

        ''' <summary>
        ''' Converts the 20 mA answer. An empty answer gives "0", except on Pulsar4Simple channel 1,
        ''' which gets the fixed "54613".
        ''' </summary>
        Public Shared Function Getvalue_mAsimulation_Calibrated20mA(ByVal vDevice As Devices, _
                                                                    ByVal channelNumber As Integer, _
                                                                    ByVal vAnswer As String) As String

            If String.IsNullOrEmpty(vAnswer) Then

                Select Case vDevice
                    Case Devices.Pulsar4advanced
                        'nop
                    Case Devices.Pulsar4Simple
                        Select Case channelNumber
                            Case 2
                                'nop
                            Case 1
                                Return 54613
                        End Select

                End Select

                Return "0"

            Else
                ' CLng converts the "&H" string to a number and throws InvalidCastException on
                ' text that is not a valid hex number, where the plain Val in the 0 mA conversion
                ' returns a number instead. Val then turns the Long back into a number, which CStr
                ' formats.
                Return CStr(Val(CLng("&H" & vAnswer)))

            End If

        End Function


        ''' <summary>
        ''' Converts the answer to the value read command. For example "1A2B" gives "6699", and an
        ''' empty answer, as for any device without a read command, gives "0".
        ''' </summary>
        Public Shared Function Getvalue_mAsimulation_value(ByVal vDevice As Devices, _
                                                           ByVal channelNumber As Integer, _
                                                           ByVal vAnswer As String) As String

            If String.IsNullOrEmpty(vAnswer) Then
                Return "0"

            Else
                Return CStr(Val(CLng("&H" & vAnswer)))

            End If


        End Function


#End Region


    End Class
End Namespace
