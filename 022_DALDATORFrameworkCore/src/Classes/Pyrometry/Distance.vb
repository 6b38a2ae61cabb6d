Namespace Classes.Pyrometry
Public Class Distance

    Public Shared Function GetCMD_Distance(vDevice As Enums.Devices) As String
        ' The same command for every device, and vDevice is not read.
        Return "df"
    End Function

    ''' <summary>
    ''' Returns MeasuredDistanceEmpty for empty or non-numeric answers. One trailing CR is removed
    ''' and only the last four characters are kept, e.g. "012345" plus CR gives 2345.
    ''' </summary>
    Public Shared Function Getvalue_Distance(vDevice As Enums.Devices, vAnswer As String) As Integer
        Dim ret As Integer = Helper.Constants.MeasuredDistanceEmpty

        'kein Text da
        If String.IsNullOrEmpty(vAnswer) Then Return ret

        'kummt ein RETURN ?
        If vAnswer.EndsWith(vbCr) Then vAnswer = Mid(vAnswer, 1, vAnswer.Length - 1)

        'kummt keine Zahl
        If Not IsNumeric(vAnswer) Then Return ret

        'mehr als vier Ziffern ?
        vAnswer = Right(vAnswer, 4)

        'kummt jetzt keine Zahl
        If Not IsNumeric(vAnswer) Then Return ret

        Return CInt(vAnswer)
    End Function
End Class
End Namespace
