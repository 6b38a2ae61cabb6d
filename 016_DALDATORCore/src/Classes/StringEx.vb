Imports System.Text
Imports System.Drawing
Imports System.Windows.Forms
Namespace Classes
Public Class StringEx

#Region "strings"
    Public Shared Function GetCommaString() As Char
        ' CChar keeps only the first character of the culture's percent decimal separator.
        Return CChar(System.Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.PercentDecimalSeparator)
    End Function

    ''' <summary>
    ''' Pads on the left up to vZeroCount. Longer input comes back unchanged, for example "7" with 3
    ''' gives "007". Nothing counts as "".
    ''' </summary>
    Public Shared Function FormatString(InputString As String, vZeroCount As Integer) As String
        If InputString Is Nothing Then InputString = ""
        While InputString.Length < vZeroCount
            InputString = "0" + InputString
        End While
        Return InputString
    End Function

    Public Shared Function InsertZeroToString(inputString As String, vReturnLength As Integer) As String
        If inputString Is Nothing Then inputString = ""
        While inputString.Length < vReturnLength
            inputString = "0" + inputString
        End While
        Return inputString
    End Function

    Public Shared Function AddSpaceToString(inputString As String, vReturnLength As Integer) As String
        If inputString Is Nothing Then inputString = ""
        While inputString.Length < vReturnLength
            ' Pads on the right. For example, "ab" with 4 gives "ab  ".
            inputString = inputString + Space(1)
        End While
        Return inputString
    End Function

	''' <summary>
	''' Korrektur für zweisprachiger Formate
	''' </summary>
	Public Shared Function ccComma(inputString As String) As String
        If String.IsNullOrEmpty(inputString) Then Return inputString
		Dim vComma As String = CStr(Basics.GetCommaString())
		' Both '.' and ',' become the culture separator, so "1,234.5" turns into two separators,
		' not a thousands group.
		inputString = inputString.Replace(".", vComma).Replace(",", vComma)
		vComma = Nothing
		Return inputString
	End Function

    ''' <summary>
    ''' Text in Byte-Array encodieren (z.B. für Stream).<br/>
    ''' DecodeFromByteArray() dekodiert den String aus den Byte-Daten.
    ''' </summary>
    ''' <param name="text2encode">der Text, der in den Byte-Array enkodiert werden soll.</param>
    ''' <returns>der enkodierte Byte-Array</returns>
    ''' <remarks>Spezielle Text-Zeichen werden von Serialisierung (binary, xml, soap) nicht unterstützt.<br/>
    ''' Beim Entfernen der Null-Bytes stören Zeichen wie z.B. CrLf in Blöcken 0000000D000A00000000000000 der sonst den Entfernungsalergorithmus zerstört.<br/>
    ''' Die Methode VB.GetByteCount("abc") schlägt oft Fehler vor, z.B. "" oder "ab´c".</remarks>
    Public Shared Function EncodeToByteArray(text2encode As String) As Byte()
        ' Unicode means UTF-16LE, so each character takes two bytes before filler is added.
        Dim strEncoding As Encoding = Encoding.Unicode

        If text2encode Is Nothing Then text2encode = ""
        Dim strBytes() As Byte = strEncoding.GetBytes(text2encode)

        Dim lstBytes As New List(Of Byte)

        Dim randomGenerator As New Random

        For Each vByte As Byte In strBytes
            ' Random.Next(0, 255) gives 0 to 254. Each data byte is preceded by one filler byte,
            ' which doubles the length. For example, "A" becomes 4 bytes.
            lstBytes.Add(CByte(randomGenerator.Next(0, 255)))
            lstBytes.Add(vByte)
        Next
        strBytes = lstBytes.ToArray

        ' download sequenz is important and can change a string sequenz
        Array.Reverse(strBytes)

        Return strBytes
    End Function

    ''' <summary>
    ''' Kehrt EncodeToByteArray() um und decodiert den original-String angegebene durch Byte-Array.
    ''' </summary>
    ''' <param name="byteArray">Byte-Array, der aus String encodiert wurde</param>
    ''' <returns>original String</returns>
    Public Shared Function DecodeFromByteArray(byteArray() As Byte) As String
        ' Reverse the array to original position
        Array.Reverse(byteArray)

        Dim lstDataBytes As New List(Of Byte)

        ' Odd indices hold the data bytes. The filler bytes at even indices are dropped.
        For vIndex As Integer = 1 To byteArray.Length Step 2
            lstDataBytes.Add(byteArray(vIndex))
        Next
        Dim dataBytes() As Byte = lstDataBytes.ToArray


        Dim e As Encoding = Encoding.Unicode
        Dim chars(e.GetCharCount(dataBytes, 0, dataBytes.Length) - 1) As Char
        e.GetChars(dataBytes, 0, dataBytes.Length, chars, 0)
        Dim str As New String(chars)

        lstDataBytes = Nothing
        dataBytes = Nothing
        e = Nothing
        chars = Nothing

        Return str
    End Function

    Public Shared Function ToByteArray(str As String) As Byte()
        Dim byteArray() As Byte = ToByteArray(str, Encoding.Unicode)
        Return byteArray
    End Function
    Public Shared Function ToByteArray(str As String, encoding As Encoding) As Byte()
        If str Is Nothing Then Return New Byte() {}
        Dim byteArray() As Byte = encoding.GetBytes(str)
        Return byteArray
    End Function

    Public Shared Function FromByteArray(byteArray() As Byte) As String
        Return FromByteArray(byteArray, Encoding.Unicode)
    End Function
    Public Shared Function FromByteArray(byteArray() As Byte, encoding As Encoding) As String
        ' Every byte is decoded with the given encoding. An empty array gives "".
        Dim chars(encoding.GetCharCount(byteArray, 0, byteArray.Length) - 1) As Char
        encoding.GetChars(byteArray, 0, byteArray.Length, chars, 0)
        Dim str As New String(chars)
        Return str
    End Function

    ''' <summary>
    ''' Gibt die Grösse eines Strings zurück, Linefeeds werden richtig berechnet (\n, \r\n, \n\r).
    ''' </summary>
    ''' <remarks>Leerzeilen werden als "X" gemessen</remarks>
    Public Shared Function MeasureText(text As String, font As Font) As Size
        If String.IsNullOrEmpty(text) Then Return New Size(0, 0)
        ' Splitting on LF only leaves any CR at the end of a line and measures it with that line.
        Dim lines() As String = text.Split(CChar(vbLf))
        Dim szX, szText, sz As Size
        Dim szBounds As Size = My.Computer.Screen.Bounds.Size
        For Each line As String In lines
            If line.Contains(vbCrLf) Then Throw New ArgumentException("text contains iligal vbNewLine")
            If line.Contains(vbCrLf) Then Throw New ArgumentException("text contains iligal vbCrLf")
            If line.Contains(vbLf) Then Throw New ArgumentException("text contains iligal vbLf")
            If line = "" Then
                ' Empty lines take the height of "X" but no width, so blank lines still add to the
                ' height.
                szX = TextRenderer.MeasureText("X", font)
                szText = New Size(0, szX.Height)
            Else
                szText = TextRenderer.MeasureText(line, font, szBounds, TextFormatFlags.SingleLine)
            End If
            ' The result is the widest line by the sum of the line heights. Each line is bounded
            ' by the screen size.
            If szText.Width > sz.Width Then sz.Width = szText.Width
            sz.Height += szText.Height
        Next
        Return sz
    End Function
#End Region

End Class
End Namespace
