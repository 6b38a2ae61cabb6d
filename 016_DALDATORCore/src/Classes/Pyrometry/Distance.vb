Namespace Classes.Pyrometry
    Public Class Distance

        ''' <summary>Returns the command that reads the distance to the target surface.</summary>
        Public Shared Function GetCMD_Distance(vDevice As Enums.Devices) As String
            ' Every device model gets the same command.
            Dim strCMD As String = "df"

            Return strCMD
        End Function

        ''' <summary>Reads value which is indicating the distance to the target surface.</summary>
        ''' <returns>Distance in value. 0000 to 9999 mm</returns>
        Public Shared Function Getvalue_Distance(vDevice As Enums.Devices, vAnswer As String) As Integer
            ' This value is returned unchanged when the answer is empty, not numeric, or its last
            ' four characters are not numeric.
            Dim intResult As Integer = Helper.Constants.MeasuredDistanceEmpty

            If String.IsNullOrEmpty(vAnswer) Then
                Return intResult
            End If

            ' Only one trailing carriage return is removed before the numeric check.
            If vAnswer.EndsWith(vbCr) Then
                vAnswer = Mid(vAnswer, 1, vAnswer.Length - 1)
            End If

            If Not IsNumeric(vAnswer) Then
                Return intResult
            End If

            ' Only the last four characters count; e.g. "012345" gives 2345, and a shorter answer
            ' is taken whole.
            Dim strValue As String = Right(vAnswer, 4)

            If Not IsNumeric(strValue) Then
                Return intResult
            End If

            intResult = strValue
            Return intResult
        End Function

    End Class
End Namespace
