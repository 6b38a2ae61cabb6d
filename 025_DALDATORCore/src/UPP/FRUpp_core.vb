' Parses an FR register answer into the whole word n and its filter fields: the sinc3 decimation
' factor, the second notch, the averaging factor, running average and chop enable. Per-field FRUpp
' subclasses call this parse, return one field, and rebuild the word from n in ToSend, so a read
' must be parsed before a write. Single-bit fields become Booleans here, unlike in the C0 and IX
' parsers. The help strings are plain text and take no part in parsing or sending.
Imports DALDATOR.Core.Enums

Namespace UPP
    Public Class FRUpp_core
        Inherits uppData_nCharsValue
        ''' <summary>
        ''' Last parsed register word, 0 until the first parse. Subclass ToSend methods copy it into
        ''' a local and edit that.
        ''' </summary>
        Public n As UInt32
        ''' <summary>
        ''' Holds bits 0-6, so its range is 0-127.
        ''' </summary>
        Public SF__x0x6 As Int64
        Public SF_help As String = "Sinc3 decimation factor (SF).1 The value (SF) written in these bits controls the oversampling (decimation factor) of the sinc3 filter." & vbNewLine _
                                        & "The output rate from the sinc3 filter is given by" & vbNewLine _
                                        & "fADC = (512,000/([SF + 1] × 64)) Hz2" & vbNewLine _
                                        & "when the chop bit (Bit 15, chop enable) = 0 and the averaging factor (AF) = 0. This is valid for all SF values ≤ 125." & vbNewLine _
                                        & "For SF = 126, fADC is forced to 60 Hz." & vbNewLine _
                                        & "For SF = 127, fADC is forced to 50 Hz." & vbNewLine _
                                        & "For information on calculating the fADC for SF (other than 126 and 127) and AF values, refer to Table 46."


        Public NOTCH2_x7 As Boolean
        Public NOTCH2_help As String = "Sinc3 modify. Set by user to modify the standard sinc3 frequency response to " & vbNewLine _
                                        & "increase the filter stop-band rejection by approximately 5 dB. " & vbNewLine _
                                        & "This is achieved by inserting a second notch (NOTCH2) at " & vbNewLine _
                                        & "fNOTCH2 = 1.333 × fNOTCH" & vbNewLine _
                                        & "where fNOTCH is the location of the first notch in the response. "

        Public AF__x13x8 As Int64
        Public AF_help As String = "Averaging factor (AF). The values written to these bits are used to implement a programmable first-order sinc3 post filter. " & vbNewLine _
                                        & "The averaging factor can further reduce ADC noise at the expense of output rate as described in Bits[6:0] (sinc3 decimation factor) in this table."

        Public RAVG2_x14 As Boolean
        Public RAVG2_help As String = "Running average-by-2 enable bit." & vbNewLine _
                                        & "Set by user to enable a running-average-by-2 function, reducing ADC noise." & vbNewLine _
                                        & "This function is automatically enabled when chopping is active. #" & vbNewLine _
                                        & "It is an optional feature when chopping is inactive, and if enabled (when chopping is inactive), " & vbNewLine _
                                        & "does not reduce the ADC output rate but does increase the settling time by one conversion period." & vbNewLine _
                                        & "Cleared by user to disable the running average function."

        Public CHOPEN_x15 As Boolean
        Public CHOPEN_help As String = "Chop enable. Set by user to enable system chopping of all active ADCs." & vbNewLine _
                                        & "When this bit is set, the ADC has very low offset errors and drift," & vbNewLine _
                                        & "but the ADC output rate is reduced by a factor of 3 if AF = 0 (see sinc3 decimation factor, Bits[6:0] in this table)." & vbNewLine _
                                        & "If AF > 0, then the ADC output update rate is the same with chop on or off. When chop is enabled, the settling time is two output periods."
        Public Sub New()
            MyBase.New(8, UppRangeCoding.HexRange)
        End Sub
        Protected Friend Overrides Function doParse(answer As String, sLength As Integer) As Object

            n = "&H" & answer

            ' The answer "0000C37F" gives SF 127, NOTCH2 False, AF 3, RAVG2 True and CHOPEN True.
            SF__x0x6 = n And &H7F
            NOTCH2_x7 = (n And (1 << 7)) <> 0
            ' AF keeps bits 8-13 here, and the loop below shifts them down. Each halving is exact
            ' because bits 0-7 are already masked off.
            AF__x13x8 = n And &H3F00
            For i As Integer = 1 To 8
                AF__x13x8 = AF__x13x8 / 2
            Next
            RAVG2_x14 = (n And (1 << 14)) <> 0
            CHOPEN_x15 = (n And (1 << 15)) <> 0


            Return n
        End Function

        ''' <summary>
        ''' The base form sends the value as a decimal integer string. Every FRUpp subclass shown
        ''' overrides it with a word passed through UIntegerToHex with width 8.
        ''' </summary>
        Public Overrides Function ToSend(newValue As Object) As String
            ' Val reads the leading number, and assigning to Integer rounds it, so "12.7" sends
            ' "13".
            Dim myNewValue As Integer = Val(newValue)
            Return myNewValue.ToString("0")

        End Function

        ''' <summary>
        ''' Command name that the FR field classes shown inherit unchanged.
        ''' </summary>
        Public Overrides ReadOnly Property CMD() As String
            Get
                Return "FR"
            End Get
        End Property
    End Class
End Namespace
