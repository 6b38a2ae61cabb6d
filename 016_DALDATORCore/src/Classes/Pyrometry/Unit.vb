' Converts temperatures between Fahrenheit and Celsius as Single values rounded to one decimal
' place, and maps unit text and enum values to each other. GetCF dispatches to the two converters.
Namespace Classes.Pyrometry
    Public Class Unit

        ''' <summary>Convert Fahrenheit value to Celsius</summary>
        Public Shared Function GetC(Tf As Single) As Single
            ' Rounds by formatting: the Double result is parsed, formatted as "0.0" and converted
            ' back. For example, 100 °F gives 37.777…, which becomes 37.8.
            Return Single.Parse((Tf - 32) / 1.8).ToString("0.0")
        End Function

        Public Shared Function GetF(Tc As Single) As Single
            Return Single.Parse((Tc * 1.8) + 32).ToString("0.0")
        End Function

        Public Shared Function GetEnumFromUnit(value As String) As Enums.TempUnit
            Select Case value
                ' Any other text, including an empty string, yields Celsius.
                Case "f", "F", "°f", "°F", "fahrenheit", "Fahrenheit"
                    Return Enums.TempUnit.F
                Case Else
            End Select

            Return Enums.TempUnit.C
        End Function

        ''' <summary>Convert value to the given unit</summary>
        Public Shared Function GetCF(T As Single, vTempNewUnit As Enums.TempUnit) As Single
            ' The target unit picks the conversion, so T is read as Fahrenheit when converting to
            ' C and as Celsius when converting to F. Any other enum value returns 0.
            Select Case vTempNewUnit
                Case Enums.TempUnit.C
                    Return GetC(T)
                Case Enums.TempUnit.F
                    Return GetF(T)
                Case Else
            End Select
        End Function

        Public Shared Function GetUnitFromEnum(value As Enums.TempUnit) As String
            Select Case value
                Case Enums.TempUnit.C
                    Return Helper.Constants.Symbol_C
                Case Enums.TempUnit.F
                    Return Helper.Constants.Symbol_F
                Case Else
            End Select
            Return String.Empty
        End Function

        ''' <summary>Convert Fahrenheit value to Celsius</summary>
        Public Shared Function ToCelsius(ByVal fahrenheitValue As Single) As Single
            Return ToCelsius(fahrenheitValue, "0.0")
        End Function

        ''' <summary>
        ''' format sets the rounding; for example, "0.00" keeps two decimals.
        ''' </summary>
        Public Shared Function ToCelsius(ByVal fahrenheitValue As Single, ByVal format As String) As Single
            Return Single.Parse((fahrenheitValue - 32) / 1.8).ToString(format)
        End Function

    End Class
End Namespace
