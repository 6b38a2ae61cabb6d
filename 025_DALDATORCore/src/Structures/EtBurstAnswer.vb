' Decodes a six-character burst reply into a 16-bit status and a single-precision temperature.
' Both are stored big-endian: status in characters 0–1, temperature in characters 2–5. Any other
' length gives an invalid, empty result.
Imports Microsoft.VisualBasic
Imports System
Imports System.Diagnostics
Imports BitConverter = System.BitConverter
Imports Array = System.Array
Imports Math = System.Math

Namespace Structures
<DebuggerDisplay("{ToString}")> _
Public Structure EtBurstAnswer

    Public Sub New(ByVal str As String)
        If (str Is Nothing) OrElse Not (str.Length() = 6) Then
            Me.Answer = ""
            Me.ByteArray = New Byte(-1) {}
            Me.Status = 0
            Me.Temp = 0
            Me.Valid = False
            Return
        End If

        Me.Answer = str
        Array.Resize(ByteArray, str.Length())
        For n As Integer = 0 To str.Length() - 1
            ' Convert.ToByte throws for characters above 255. Input built one byte per character,
            ' as TcpPort.ReadExisting does, always fits.
            ByteArray(n) = Convert.ToByte(str.Chars(n))
        Next

        ' The pair is swapped for BitConverter on a little-endian host, for example 0x01,0x02
        ' gives 258.
        Dim testArray(1) As Byte
        testArray(0) = ByteArray(1)
        testArray(1) = ByteArray(0)

        Status = BitConverter.ToUInt16(testArray, 0)

        ' The four bytes are reversed, for example 0x41,0xC8,0x00,0x00 gives 25.0.
        ReDim testArray(3)
        testArray(0) = ByteArray(5)
        testArray(1) = ByteArray(4)
        testArray(2) = ByteArray(3)
        testArray(3) = ByteArray(2)

        Temp = BitConverter.ToSingle(testArray, 0)

        Valid = True

    End Sub

    Public Overrides Function ToString() As String
        If Valid Then
            Return String.Format("temp={0}°C, st={1}", Me.Temp, Status)

        Else
            Return String.Format("<!Valid>")

        End If

    End Function

    Public Answer As String
    Public ByteArray() As Byte

    Public ReadOnly Temp As Single
    Public ReadOnly Status As Integer
    Public ReadOnly Valid As Boolean

End Structure
End Namespace
