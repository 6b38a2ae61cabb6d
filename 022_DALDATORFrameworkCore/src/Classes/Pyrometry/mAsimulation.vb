' Maps each device to the command strings used for mA simulation and turns the device's
' hexadecimal replies into numbers. These commands switch simulation mode on and off, lock and
' read the keyboard, read the calibration points at 0, 4 and 20 mA, and read or write the
' simulated value. Every member is a Shared function and no state is kept, so the caller sends a
' returned command and passes the reply to the matching Getvalue function. An empty command string
' means the device has no such command. Channel numbers start at 1 and default to 1, and only the
' Pulsar4 variants use channel 2.
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Classes.Pyrometry
Imports DALDATOR.Framework.Core.Structures

Namespace Classes.Pyrometry
<System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
<System.Diagnostics.DebuggerDisplay("{ToString}")> _
Public Class mAsimulation

#Region "mAsimulation supported"

    ''' <summary>
    ''' The device argument is not examined, so the support checks in the functions below currently
    ''' always pass.
    ''' </summary>
    Public Shared Function GetFixed_mAsimulationMode_Supported(ByVal vDevice As DALDATOR.Framework.Core.Enums.Devices) As Boolean
        'im Falle von moeglichen Ausnahmen einfach die Funktion erweitern (siehe z.B. Funktin GetFixed_Keyboard_Available)

        Return True
    End Function


    ''' <summary>
    ''' The Pulsar4 variants report two channels and every other device reports one.
    ''' </summary>
    Public Shared Function GetFixed_mAsimulation_ChannelCount(ByVal vDevice As DALDATOR.Framework.Core.Enums.Devices) As Integer

        If GetFixed_mAsimulationMode_Supported(vDevice) = False Then
            Return Nothing
        End If

        Select Case vDevice
            Case Devices.Pulsar4Advanced, Devices.Pulsar4Simple, Devices.Pulsar4
                Return 2
            Case Else
                Return 1
        End Select

    End Function

    ''' <summary>
    ''' Pulsar4Simple and Pulsar4 accept channels 1 and 2, while Pulsar4Advanced accepts only
    ''' channel 2; for example, Pulsar4Advanced with channel 1 gives False. Other devices accept
    ''' only channel 1, and channel 0 or negative numbers are always rejected.
    ''' </summary>
    Public Shared Function GetFixed_mAsimulation_ChannelSupported(vDevice As DALDATOR.Framework.Core.Enums.Devices, vChannelNumber As Integer) As Boolean

        If GetFixed_mAsimulationMode_Supported(vDevice) = False Then
            Return False
        End If

        Select Case vDevice
            Case Devices.Pulsar4Advanced, Devices.Pulsar4Simple, Devices.Pulsar4
                If vChannelNumber = 1 OrElse vChannelNumber = 2 Then
                    If vDevice = Devices.Pulsar4Advanced AndAlso vChannelNumber = 1 Then
                        Return False
                    End If
                    Return True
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
    ''' Decides whether the device's analog values use 16-bit or 12-bit resolution, and falls back
    ''' to 12-bit whenever no rule applies.
    ''' </summary>
    Public Shared Function GetFixed_mAsimulation_AdcBitType(
        ByVal vDevice As DALDATOR.Framework.Core.Enums.Devices,
        vOrderNumber As String,
        v20mA As Integer,
        vThermostatAvailable As Boolean) As DALDATOR.Framework.Core.Enums.AdcBitType

        ' True here selects 16-bit at the end, and false selects 12-bit.
        Dim vReturn As Boolean = False
        If GetFixed_mAsimulationMode_Supported(vDevice) = False Then
            vReturn = False
        Else
            Select Case vDevice
                Case Devices.Pulsar4Simple, Devices.Pulsar4Advanced
                    vReturn = True
                Case devices.IS6_IGA6,
                     Devices.ISR6,
                     devices.IGA6µ23,
                     Devices.IGAR6
                    If vDevice = Devices.ISR6 AndAlso vThermostatAvailable = True Then
                        vReturn = True
                    Else
                        ' A 20 mA calibration value above &HFFF (4095, the largest 12-bit number)
                        ' can only come from a 16-bit converter, so 4095 gives 12-bit and 54613
                        ' gives 16-bit.
                        vReturn = (v20mA > &HFFF)
                    End If
                Case Devices.IGA_140µ23
                    vReturn = True
                Case "07" '>320 °C et >200 °C, seulement IS-IGA 320 LO
                    ' The order number is read as hexadecimal and must equal this exact value. A
                    ' string that is not hexadecimal makes Val stop early, so it never matches.
                    If Val("&h" & vOrderNumber) = 3840770 Then
                        vReturn = True
                    Else
                        vReturn = False
                    End If
                Case Else
                    vReturn = False
            End Select
        End If

        If vReturn = True Then
            Return AdcBitType.x16Bit
        Else
            Return AdcBitType.x12Bit
        End If

    End Function

    ''' <summary>
    ''' Serves to activate mAsimulation mode.
    ''' </summary>
    Public Shared Function GetCMD_mAsimulationMode_On(vDevice As DALDATOR.Framework.Core.Enums.Devices) As String

        ' Old devices have no separate start command and get an empty string. Other devices reuse
        ' the calibration-start command from Basics.
        If Basics.GetFixed_OldDevice(vDevice) = True Then
            Return String.Empty
        Else
            Return Basics.GetCMD_Mode_CalibrationStart(vDevice)
        End If

    End Function

    Public Shared Function GetCMD_mAsimulationMode_Off(ByVal vDevice As DALDATOR.Framework.Core.Enums.Devices) As String

        ' Old devices leave the mode with "re", and newer ones reuse the calibration-end command
        ' from Basics.
        If Basics.GetFixed_OldDevice(vDevice) = True Then
            Return "re"
        Else
            Return Basics.GetCMD_Mode_CalibrationEnd(vDevice)
        End If

    End Function

    ''' <summary>
    ''' The three keyboard commands exist only for Pulsar4Advanced and Pulsar4Simple. Every other
    ''' device, plain Pulsar4 included, gets an empty string.
    ''' </summary>
    Public Shared Function GetCMD_mAsimulation_Keyboard_Read_status(ByVal device As DALDATOR.Framework.Core.Enums.Devices) As String

        Select Case device
            Case Devices.Pulsar4Advanced, Devices.Pulsar4Simple
                Return "lk"
        End Select

        Return ""

    End Function

    Public Shared Function GetCMD_mAsimulation_Keyboard_Write_Lock(ByVal device As DALDATOR.Framework.Core.Enums.Devices) As String

        Select Case device
            Case Devices.Pulsar4Advanced, Devices.Pulsar4Simple
                Return "lk1"
        End Select

        Return ""

    End Function

    Public Shared Function GetCMD_mAsimulation_Keyboard_Write_Unlock(ByVal device As DALDATOR.Framework.Core.Enums.Devices) As String

        Select Case device
            Case Devices.Pulsar4Advanced, Devices.Pulsar4Simple
                Return "lk0"
        End Select

        Return ""

    End Function

    ''' <summary>
    ''' A reply longer than two characters counts as unlocked. Val turns the reply into a number, so
    ''' 1 and 3 give True and 0 and 2 give False; a reply that is not numeric becomes 0. Any other
    ''' number throws.
    ''' </summary>
    Public Shared Function Getvalue_mAsimulation_KeyboardStatus(ByVal device As DALDATOR.Framework.Core.Enums.Devices, ByVal answer As String) As Boolean

        Select Case device
            Case Devices.Pulsar4Advanced, Devices.Pulsar4Simple
                If String.IsNullOrEmpty(answer) Then
                    Return False
                End If
                If answer.Length > 2 Then
                    Return False
                End If
                Select Case Val(answer)
                    Case 0 : Return False
                    Case 1 : Return True
                    Case 2 : Return False
                    Case 3 : Return True
                    Case Else
                        Throw New NotImplementedException
                End Select
        End Select

        ' Devices without a keyboard command always report False.
        Return False

    End Function


    ''' <summary>
    ''' The old-device check comes first, so old devices get their own command whatever model they
    ''' are. IN2000 has no branch of its own, so it drops to the empty return at the end, as do
    ''' channels other than 1 and 2 on the Pulsar4 and T_400 branches.
    ''' </summary>
    Public Shared Function GetCMD_Read_mAsimulation_Calibrated00mA(ByVal vDevice As DALDATOR.Framework.Core.Enums.Devices, Optional vChannelNumber As Integer = 1) As String
        If Basics.GetFixed_OldDevice(vDevice) = True Then
            Return "eýr0E"
        End If

        Select Case vDevice
            Case Devices.ISR6, Devices.IGA6µ23, Devices.IS6_IGA6, Devices.IGAR6
                Return "RD01146C"
            Case Devices.IGA_320µ23, Devices.IGA_140µ23, Devices.IS_IGA_320, Devices.IN6µ78, Devices.ISR320
                Return "RD01E019"
            Case Devices.IN2000
            Case Devices.PI6000, Devices.PI6000N
                Return "LE02001F"
            Case Devices.Pulsar4Advanced, Devices.Pulsar4Simple
                Select Case vChannelNumber
                    Case 1
                        Select Case vDevice
                            Case Devices.Pulsar4Advanced
                                Throw New NotImplementedException
                            Case Devices.Pulsar4Simple
                                Return ""
                        End Select
                    Case 2 : Return "RD011493"
                End Select

            Case Devices.T_400
                Select Case vChannelNumber
                    Case 1 : Return "RD01E019"
                    Case 2 : Return "RD01E010"
                End Select

            ' Select Case compares these string literals with the enum's numeric values, so each
            ' one matches the device with that number.
            Case "70", "71", "73" : Return "LE02320233"
            Case Else : Return "LE02032C"
        End Select

        Return ""

    End Function

    ''' <summary>
    ''' Unlike the 0 mA and 20 mA reads, this read returns an empty string for old devices and for
    ''' PI6000, and it has a command for IN2000.
    ''' </summary>
    Public Shared Function GetCMD_Read_mAsimulation_Calibrated04mA(ByVal vDevice As DALDATOR.Framework.Core.Enums.Devices, Optional vChannelNumber As Integer = 1) As String

        If Basics.GetFixed_OldDevice(vDevice) = True Then
            Return String.Empty
        End If

        Select Case vDevice
            Case Devices.ISR6, Devices.IGA6µ23, Devices.IS6_IGA6, Devices.IGAR6
                Return "RD01146D"
            Case Devices.IGA_320µ23, Devices.IGA_140µ23, Devices.IS_IGA_320, Devices.IN6µ78, Devices.ISR320
                Return "RD01E01A"
            Case Devices.IN2000
                Return "LE0200B2"
            Case Devices.PI6000, Devices.PI6000N
                Return String.Empty
            Case Devices.Pulsar4Advanced, Devices.Pulsar4Simple
                Select Case vChannelNumber
                    Case 1
                        Select Case vDevice
                            Case Devices.Pulsar4Advanced
                                Throw New NotImplementedException
                            Case Devices.Pulsar4Simple
                                Return ""
                        End Select
                    Case 2 : Return "RD011494"
                    Case Else : Return ""
                End Select

            Case Devices.T_400
                Select Case vChannelNumber
                    Case 1 : Return "RD01E01A"
                    Case 2 : Return "RD01E01E"
                    Case Else : Return String.Empty
                End Select


            Case "70", "71", "73" : Return "LE022E022F"
            Case Else : Return "LE02032E"
        End Select
        Return ""

    End Function

    ''' <summary>
    ''' The 20 mA read follows the same device and channel layout as the 0 mA read, but it also has
    ''' commands for IN2000 and PI6000.
    ''' </summary>
    Public Shared Function GetCMD_Read_mAsimulation_Calibrated20mA(ByVal vDevice As DALDATOR.Framework.Core.Enums.Devices, Optional vChannelNumber As Integer = 1) As String

        If Basics.GetFixed_OldDevice(vDevice) = True Then
            Return "eýr0F"
        End If

        Select Case vDevice
            Case Devices.ISR6, Devices.IGA6µ23, Devices.IS6_IGA6, Devices.IGAR6
                Return "RD01146E"
            Case Devices.IGA_320µ23, Devices.IGA_140µ23, Devices.IS_IGA_320, Devices.IN6µ78, Devices.ISR320
                Return "RD01E01B"
            Case Devices.IN2000
                Return "LE0200B4"
            Case Devices.PI6000, Devices.PI6000N
                Return "LE020023"
            Case Devices.Pulsar4Advanced, Devices.Pulsar4Simple
                Select Case vChannelNumber
                    Case 1
                        Select Case vDevice
                            Case Devices.Pulsar4Advanced
                                Throw New NotImplementedException
                            Case Devices.Pulsar4Simple
                                Return ""
                        End Select
                    Case 2 : Return "RD011495"
                    Case Else : Return String.Empty
                End Select

            Case Devices.T_400
                Select Case vChannelNumber
                    Case 1 : Return "RD01E01B"
                    Case 2 : Return "RD01E01F"
                    Case Else : Return ""
                End Select

            Case "70", "71", "73" : Return "LE02300231"
            Case Else : Return "LE020330"
        End Select

        Return ""

    End Function

    ''' <summary>
    ''' Einstellen eines Wertes (im Falle eines Dualgeräts)
    ''' </summary>
    Public Shared Function GetCMD_Write_mAsimulation_Value(ByVal vDevice As DALDATOR.Framework.Core.Enums.Devices, Optional vChannelNumber As Integer = 1) As String

        ' The numeric string cases match devices by their enum values. Any device not listed, and
        ' a Pulsar4 channel other than 1 or 2, falls through to "KD".
        Select Case vDevice
            Case "50", "51", "52", "53", "54", "55", "57", "97", "98"
                'nur addon 
                Return "mz"
            Case "32"
                Return "ka"
            Case Devices.ISR6, devices.IS6_IGA6,
                 devices.IGA6µ23, Devices.IGAR6, Devices.IGA_320µ23,
                 Devices.IGA_140µ23, Devices.IS_IGA_320,
                 Devices.IN2000, Devices.IN_6_PL2_plus,
                 Devices.IN6µ78, Devices.ISR320, Devices.Pulsar4Advanced, Devices.Pulsar4Simple,
                 Devices.T_400 'Welches = 7F ?
                Select Case vDevice
                    Case Devices.Pulsar4Advanced, Devices.Pulsar4Simple, Devices.Pulsar4
                        Select Case vChannelNumber
                            Case 1 : Return "KV2"
                            Case 2 : Return "KV3"
                        End Select
                    Case Else
                        Return "KV2"
                End Select
            Case "70", "71", "73" 'CTlaser
                Return "KD"
        End Select

        Return "KD"

    End Function


    ''' <summary>
    ''' Only the Pulsar4 variants have a read-back command, chosen by channel. Every other device
    ''' gets an empty string.
    ''' </summary>
    Public Shared Function GetCMD_Read_mAsimulation_Value(ByVal vDevice As DALDATOR.Framework.Core.Enums.Devices, Optional vChannelNumber As Integer = 1) As String


        Select Case vDevice
            Case Devices.Pulsar4Advanced, Devices.Pulsar4Simple
                Select Case vChannelNumber
                    Case 1 : Return "KV2"
                    Case 2 : Return "KV3"
                End Select
        End Select

        Return ""

    End Function


    ''' <summary>
    ''' The reply is parsed as hexadecimal, so "1A" gives 26, and the number is returned as text. An
    ''' empty reply gives "0" on every branch, because the Integer 0 also converts to "0".
    ''' </summary>
    Public Shared Function Getvalue_mAsimulation_Calibrated00mA(vDevice As DALDATOR.Framework.Core.Enums.Devices, ByVal channelNumber As Integer, vAnswer As String) As String

        If String.IsNullOrEmpty(vAnswer) Then
            Select Case vDevice
                Case Devices.Pulsar4Advanced : Return 0
                Case Devices.Pulsar4Simple
                    Select Case channelNumber
                        Case 1 : Return 0
                        Case 2 : Return 0
                    End Select
            End Select
            Return "0"
        End If

        Return Val("&H" + vAnswer)

    End Function

    Public Shared Function Getvalue_mAsimulation_Calibrated04mA(vDevice As DALDATOR.Framework.Core.Enums.Devices, ByVal channelNumber As Integer, vAnswer As String, v0mA As Integer, v20mA As Integer) As String

        If String.IsNullOrEmpty(vAnswer) Then
            ' An old device sends no 4 mA reply, so the value is computed instead. LinearEq is
            ' given the point 4 on the range 0 to 20 together with the 0 mA and 20 mA calibration
            ' values, and a negative result is raised to 0.
            If Basics.GetFixed_OldDevice(vDevice) = True Then
                Dim val As Integer = CInt(New LinearEq().GetY(4,
                     New Range(0, 20),
                     New Range(v0mA, v20mA)))
                If val < 0 Then
                    val = 0
                End If
                Return val
            End If

            Select Case vDevice
                Case Devices.Pulsar4Advanced : Return 0
                Case Devices.Pulsar4Simple
                    Select Case channelNumber
                        ' 10923 is one fifth of 54613, rounded (54613 × 4 / 20 ≈ 10922.6). That is
                        ' the 4 mA point on a line from 0 at 0 mA to the channel's 20 mA default.
                        Case 1 : Return 10923
                        Case 2 : Return 0
                    End Select
            End Select
            Return "0"
        End If

        ' A non-empty reply is parsed the same way as the 0 mA reply.
        Return Getvalue_mAsimulation_Calibrated00mA(vDevice, channelNumber, vAnswer)

    End Function

    Public Shared Function Getvalue_mAsimulation_Calibrated20mA(vDevice As DALDATOR.Framework.Core.Enums.Devices, ByVal channelNumber As Integer, vAnswer As String) As String

        If String.IsNullOrEmpty(vAnswer) Then
            Select Case vDevice
                Case Devices.Pulsar4Advanced : Return 0
                Case Devices.Pulsar4Simple
                    Select Case channelNumber
                        Case 1 : Return 54613 '0xD555
                        Case 2 : Return 0
                    End Select
            End Select
            Return "0"
        End If

        ' CLng throws on a reply that is not valid hexadecimal, where Val in the 0 mA parser would
        ' stop early without an error. The result passes through Val and is returned as text.
        Return Val(CLng("&H" + vAnswer))

    End Function

    ''' <summary>
    ''' The simulated value is parsed like the 20 mA reply, and an empty reply gives "0".
    ''' </summary>
    Public Shared Function Getvalue_mAsimulation_value(vDevice As DALDATOR.Framework.Core.Enums.Devices, ByVal channelNumber As Integer, vAnswer As String) As String

        If String.IsNullOrEmpty(vAnswer) Then
            Return "0"
        End If

        Return Val(CLng("&H" + vAnswer))

    End Function

#End Region

End Class
End Namespace
