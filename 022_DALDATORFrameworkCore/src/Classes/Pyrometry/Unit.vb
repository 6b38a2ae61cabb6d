' Converts temperatures between Celsius and Fahrenheit and maps unit text to and from the TempUnit
' enum. The conversions round by formatting the result to text and reading it back, to one decimal
' unless ToCelsius is given another format.
Imports DALDATOR.Framework.Core.Enums

Namespace Classes.Pyrometry
    Public Class Unit


        ''' <summary>
        ''' Convert Temp From Fahrenheit To Celcius
        ''' Tc = (Tf - 32) / 1.8
        ''' </summary>
        ''' <param name="Tf">Temperature in Fahrenheit</param>
        ''' <returns>Temperature in Celcius</returns>
        Public Shared Function GetC(ByVal Tf As Single) As Single
            ' Rounding works through text: Tf = 100 gives 37.777…, formatted "37.8" and converted
            ' back to 37.8.
            Return CSng(Single.Parse(CStr((Tf - 32) / 1.8)).ToString("0.0"))
        End Function

        ''' <summary>
        ''' Convert Temp From Celcius To Fahrenheit
        ''' Tf = Tc * 1.8 + 32
        ''' </summary>
        ''' <param name="Tc">Temperature in Celcius</param>
        ''' <returns>Temperature in Fahrenheit</returns>
        Public Shared Function GetF(ByVal Tc As Single) As Single
            Return CSng(Single.Parse(CStr(Tc * 1.8 + 32)).ToString("0.0"))
        End Function

        Public Shared Function GetEnumFromUnit(ByVal value As String) As TempUnit
            Select Case value
                ' Only these exact spellings mean Fahrenheit; any other text, including empty,
                ' falls to Celsius.
                Case "f", "F", "°f", "°F", "fahrenheit", "Fahrenheit"
                    Return TempUnit.F
                Case Else
                    Return TempUnit.C
            End Select
        End Function

        ''' <summary>
        ''' T is read as being in the other unit: target C converts from Fahrenheit, target F from
        ''' Celsius. Any other enum value returns 0.
        ''' </summary>
        Public Shared Function GetCF(ByVal T As Single, ByVal vTempNewUnit As TempUnit) As Single
            Dim Tmp As Single
            Select Case vTempNewUnit
                Case TempUnit.C
                    Tmp = GetC(T)
                Case TempUnit.F
                    Tmp = GetF(T)
            End Select

            Return Tmp
        End Function

        Public Shared Function GetUnitFromEnum(ByVal value As TempUnit) As String
            Select Case value
                Case TempUnit.C
                    Return Helper.Constants.Symbol_C
                Case TempUnit.F
                    Return Helper.Constants.Symbol_F
            End Select
            ' Reached only for enum values other than C and F.
            Return String.Empty
        End Function

        Public Shared Function ToCelsius(ByVal fahrenheitValue As Single) As Single
            Return ToCelsius(fahrenheitValue, "0.0")
        End Function

        ''' <summary>
        ''' Whatever format yields must be text that CSng can parse back.
        ''' </summary>
        Public Shared Function ToCelsius(ByVal fahrenheitValue As Single, ByVal format As String) As Single
            Return CSng(Single.Parse(CStr((fahrenheitValue - 32) / 1.8)).ToString(format))
        End Function


    End Class
End Namespace
