' Provides Shared string helpers: detecting the decimal separator, left- or right-padding to a
' fixed length, a paired byte encoding with random filler bytes, plain encoding to and from byte
' arrays, and measuring multi-line text for a font. ccComma relies on Basics.GetCommaString, and
' the single-argument ToByteArray and FromByteArray overloads default to Encoding.Unicode
' (UTF-16). DecodeFromByteArray undoes the layout built by EncodeToByteArray, so the two must be
' used together.
Imports System.Text

Namespace Classes
Public Class StringEx

    ''' <summary>
    ''' Finds the current culture's decimal separator by parsing "11.55" and then "11,55", keeping
    ''' whichever gives exactly 11.55. A parse that fails or gives a different number falls through
    ''' to the next try, and if neither gives 11.55 an exception is thrown.
    ''' </summary>
    Public Shared Function GetCommaString() As Char
        Dim ret As Double
        Try
            ret = 0
            If Double.TryParse("11.55", ret) Then If ret = 11.55 Then Return "."
        Catch ex As Exception
            'nothing to do, try the other
        End Try

        Try
            ret = 0
            If Double.TryParse("11,55", ret) Then If ret = 11.55 Then Return ","
        Catch ex As Exception
            'nothing to do
        End Try

        Throw New Exception("comma not presented")
    End Function
    ''' <summary>
    ''' Erzeugung des richtigen Datei Names aus bestimmten IDs
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function FormatString(InputString As String, vZeroCount As Integer) As String
        ' Pads on the left with "0" up to vZeroCount characters, so ("42", 5) gives "00042".
        ' Longer strings and counts of 0 or less come back unchanged, and Nothing is treated as an
        ' empty string.
        If InputString Is Nothing Then InputString = ""
        Do Until InputString.Length >= vZeroCount
            InputString = "0" & InputString
        Loop
        Return InputString
    End Function

    ''' <summary>
    ''' Get String Length und fill up with Zero
    ''' </summary>
    ''' <param name="inputString"></param>
    ''' <param name="vReturnLength"></param>
    ''' <returns></returns>
    Public Shared Function InsertZeroToString(inputString As String, vReturnLength As Integer) As String
        If inputString Is Nothing Then inputString = ""
        Do Until inputString.Length >= vReturnLength
            inputString = "0" & inputString
        Loop
        Return inputString
    End Function

    ''' <summary>
    ''' Get String Length und fill up with space
    ''' </summary>
    ''' <param name="inputString"></param>
    ''' <param name="vReturnLength"></param>
    ''' <returns></returns>
    Public Shared Function AddSpaceToString(inputString As String, vReturnLength As Integer) As String
        If inputString Is Nothing Then inputString = ""
        ' Pads on the right with spaces instead, so ("ab", 4) gives "ab  "; strings that are
        ' already long enough are not cut.
        While inputString.Length < vReturnLength
            inputString = inputString & Space(1)
        End While
        Return inputString
    End Function

    ''' <summary>
    ''' convert string to current comma style
    ''' </summary>
    ''' <param name="inputString"></param>
    ''' <returns></returns>
    Public Shared Function ccComma(ByVal inputString As String) As String
        If String.IsNullOrEmpty(inputString) Then Return inputString

        Dim token As String = Basics.GetCommaString()
        ' Both separators become the current one, so "12,5" becomes "12.5" when the token is ".".
        inputString = inputString.Replace(".", token).Replace(",", token)
        token = Nothing

        Return inputString
    End Function

    Public Shared Function EncodeToByteArray(text2encode As String) As Byte()
        Dim enc As System.Text.Encoding = System.Text.Encoding.Unicode
        If (text2encode Is Nothing) Then text2encode = String.Empty

        Dim ret As Byte() = enc.GetBytes(text2encode)

        ' Each UTF-16 byte is preceded by a random filler byte from r.Next(0, 255), which gives 0
        ' to 254, doubling the length; the whole array is then reversed. "A" gives the bytes 41
        ' 00, then r1 41 r2 00, then 00 r2 41 r1.
        Dim allDate As New List(Of Byte)
        Dim r As New Random
        For Each b As Byte In ret
            allDate.Add(CType(r.Next(0, 255), Byte))
            allDate.Add(b)
        Next

        ret = allDate.ToArray
        System.Array.Reverse(ret)

        EncodeToByteArray = ret
        enc = Nothing
        ret = Nothing
        allDate = Nothing
    End Function

    Public Shared Function DecodeFromByteArray(byteArray As Byte()) As String
        ' Array.Reverse works in place, so the caller's array is reversed too. After that the real
        ' bytes sit at the odd indexes 1, 3, 5 and so on, which is why the loop starts at 1 with
        ' step 2; the input length must be even, as EncodeToByteArray produces.
        System.Array.Reverse(byteArray)

        Dim allDate As New List(Of Byte)
        For i As Integer = 1 To byteArray.Length Step 2
            allDate.Add(byteArray(i))
        Next
        Dim newByte As Byte() = allDate.ToArray

        Dim enc As System.Text.Encoding = System.Text.Encoding.Unicode
        ' The char buffer is sized from GetCharCount, so GetChars fills it exactly; an empty input
        ' gives an empty string.
        Dim str(enc.GetCharCount(newByte, 0, newByte.Length) - 1) As Char
        enc.GetChars(newByte, 0, newByte.Length, str, 0)

        DecodeFromByteArray = New String(str)
        allDate = Nothing
        newByte = Nothing
        enc = Nothing
        str = Nothing
    End Function

    ''' <summary>
    ''' String in ein ByteArray umwandeln.
    ''' </summary>
    ''' <param name="str"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ToByteArray(ByVal str As String) As Byte()
        Return ToByteArray(str, System.Text.Encoding.Unicode)
    End Function

    ''' <summary>
    ''' String in ein ByteArray umwandeln.
    ''' </summary>
    ''' <param name="str"></param>
    ''' <param name="encoding"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ToByteArray(ByVal str As String, encoding As Encoding) As Byte()
        If str Is Nothing Then Return New Byte() {}
        Return encoding.GetBytes(str)
    End Function

    Public Shared Function FromByteArray(byteArray As Byte()) As String
        Return FromByteArray(byteArray, System.Text.Encoding.Unicode)
    End Function

    Public Shared Function FromByteArray(byteArray As Byte(), encoding As Encoding) As String
        Dim strAsChar(encoding.GetCharCount(byteArray, 0, byteArray.Length) - 1) As Char
        encoding.GetChars(byteArray, 0, byteArray.Length, strAsChar, 0)

        FromByteArray = New String(strAsChar)
    End Function

    Public Shared Function MeasureText(ByVal text As String, ByVal font As System.Drawing.Font) As System.Drawing.Size

        'es gibt keinen text ?
        If String.IsNullOrEmpty(text) Then Return New Size(0, 0)

        ' Each LF-separated line is measured on its own as a single line within the screen size.
        ' The width of the result is that of the widest line, and the height is the sum of all
        ' line heights, with an empty line counted at the height of "X". For example, "ab"
        ' followed by vbLf gives the width of "ab" and the height of "ab" plus that of "X".
        Dim lines() As String = text.Split(vbLf)

        Dim s1 As New Size
        Dim s2 As New Size
        Dim MyScreenSize As Size = My.Computer.Screen.Bounds.Size

        For Each line As String In lines
            If line.Contains(vbNewLine) Then Throw New ArgumentException("text contains iligal vbNewLine")
            If line.Contains(vbCrLf) Then Throw New ArgumentException("text contains iligal vbCrLf")
            If line.Contains(vbLf) Then Throw New ArgumentException("text contains iligal vbLf")

            If line = "" Then
                s1 = New Size(0, TextRenderer.MeasureText("X", font).Height)
            Else
                s1 = TextRenderer.MeasureText(line, font, MyScreenSize, TextFormatFlags.SingleLine)
            End If

            If s2.Width < s1.Width Then s2.Width = s1.Width

            s2.Height += s1.Height
        Next

        Return s2
    End Function
End Class
End Namespace
