Imports System.Globalization

Namespace API.Conv
  Public Module Conv

    ''' <summary>
    ''' A number the driver writes with a dot is shown with the decimal separator of the current
    ''' culture. A resolution between 0 and 1 sets the decimals (0.001 gives three); other
    ''' resolutions keep the decimals as read. Text that is no number is returned as it is, and so
    ''' is everything when keepdot is True.
    ''' </summary>
    Public Function dot2comma(value As String, resolution As Single, keepdot As Boolean) As String
      Dim number As Double
      If keepdot OrElse Not Double.TryParse(value, NumberStyles.Float, CultureInfo.InvariantCulture, number) Then Return value
      If resolution > 0 AndAlso resolution < 1 Then
        Dim decimals = CInt(System.Math.Ceiling(-System.Math.Log10(resolution) - 0.000001))
        Return number.ToString("F" & decimals, CultureInfo.CurrentCulture)
      End If
      Return value.Replace(".", CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
    End Function

  End Module
End Namespace
