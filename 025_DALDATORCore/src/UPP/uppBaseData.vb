' Models the answers to the device's two-letter commands: each concrete class names its command in
' CMD, checks a raw answer in bAnswerOk_upp and turns it into a value in doParse, and some also
' build the text to send back in ToSend. Parse and TryParse in the base class fix the order of
' steps: the shared non-empty and length check, then the subclass check, then doParse, with the
' raw text kept in Answer and the result in CurValue. Every instance that is not itself a
' UppRangeData builds a UppRangeData companion in its constructor. That companion holds the coding
' (decimal, hex, decimal with A read as 0, or none) and sends the owner's command with a question
' mark to read a min/max pair. uppData_nCharsValue reads its coding back from that companion, so
' the two objects stay linked.
Namespace UPP

    ''' <summary>
    ''' The debugger shows ToString, so it displays the type name, the last answer and the current
    ''' value, if there is one.
    ''' </summary>
    <DebuggerDisplay("{ToString}")> _
    Public MustInherit Class UppData
        ''' <summary>
        ''' Set in parseMethod before doParse runs, so it holds the last answer that passed
        ''' bAnswerOk even when doParse then fails and CurValue keeps its earlier value.
        ''' </summary>
        Public Answer As String                              'Fehlerhafte Antwort, muß hier also gespeichert werden
        ''' <summary>
        ''' bAnswerOk writes this before any check, so a rejected answer still changes it;
        ''' uppData_Range halves it to split and pad Min and Max, and it is 0 until the first check.
        ''' </summary>
        Protected Friend sLength As Integer                  'soll Länge der Antwort (nützlich für RangeData, sonst immer 2)
        ''' <summary>
        ''' Left Nothing only on UppRangeData instances themselves; see ctrRangeUpp.
        ''' </summary>
        Private _uppRangeData As UppRangeData           'RangeUpp für Temperatur-, Spannung- ... Liefer-Bereiche
        Public CMD_pre As String
        Public CMD_post As String
        Public CMD_add As String
        ''' <summary>
        ''' Written only by parseMethod after doParse returns; a failed parse leaves the earlier
        ''' value in place.
        ''' </summary>
        Private _curValue As Object

        ''' <summary>
        ''' Subclass content check; it runs only after bAnswerOk has turned away Nothing, empty and
        ''' wrong-length answers.
        ''' </summary>
        Protected Friend MustOverride Function bAnswerOk_upp(answer As String, _
                                                             shouldLength As Integer) As Boolean

        ''' <summary>
        ''' Turns an answer that passed both checks into the value kept in CurValue; if it throws,
        ''' Parse passes the exception on and TryParse turns it into False.
        ''' </summary>
        Protected Friend MustOverride Function doParse(answer As String, _
                                                                sLength As Integer) As Object

        ''' <summary>
        ''' Command text this answer belongs to; UppRangeData appends a question mark to its owner's
        ''' command.
        ''' </summary>
        Public MustOverride ReadOnly Property CMD() As String

        Public Overrides Function ToString() As String
            If CurValue Is Nothing Then
                Return String.Format("{0}, Answer={1}", Me.GetType.Name, Answer)
            Else
                Return String.Format("{0}, Answer={1}, CurValue={2}", Me.GetType.Name, Answer, CurValue.ToString)
            End If
        End Function

        ''' <summary>
        ''' The coding is not stored here but handed to the range companion built in ctrRangeUpp.
        ''' </summary>
        Public Sub New(coding_range As Core.Enums.UppRangeCoding)
            ctrRangeUpp(coding_range) 'evtl. gibts noch einen RangeUpp vom Device
        End Sub

        Private Sub ctrRangeUpp(coding_range As Core.Enums.UppRangeCoding)
            ' A UppRangeData gets no companion of its own; without this test, building a
            ' UppRangeData would run this constructor again and recurse without end.
            If Not TypeOf (Me) Is UppRangeData Then
                ' The companion keeps a reference to this still-unfinished object and the same
                ' coding, so its Coding_range equals the value passed in.
                _uppRangeData = New UppRangeData(Me, coding_range)
            End If
        End Sub

        Private Function bAnswerOk(answer As String, _
                                   shouldLength As Integer) As Boolean
            ' Stored first so doParse can use it later; parseMethod is reached only after this
            ' check has passed.
            sLength = shouldLength
            If Not String.IsNullOrEmpty(answer) Then
                ' The one-argument Parse and TryParse pass answer.Length, so there this test
                ' always holds and only emptiness and the subclass check decide.
                If answer.Length = shouldLength Then
                    If bAnswerOk_upp(answer, _
                                     shouldLength) Then
                        Return True
                    End If
                End If
            End If
            Return False
        End Function

        ''' <summary>
        ''' answer must not be Nothing here, because its Length is read before any check runs.
        ''' </summary>
        Public Sub Parse(answer As String)
            Parse(answer, _
                  answer.Length)
        End Sub

        Public Function TryParse(answer As String) As Boolean
            Return TryParse(answer, _
                         answer.Length)
        End Function

        ''' <summary>
        ''' Throws ArgumentException for a rejected answer; exceptions from doParse come through
        ''' parseMethod unchanged.
        ''' </summary>
        Public Sub Parse(answer As String, _
                              shouldLength As Integer)
            If Not bAnswerOk(answer, _
                             shouldLength) Then
                Throw New ArgumentException
            End If
            Me.parseMethod(answer, _
                           shouldLength, _
                           True)
        End Sub

        ''' <summary>
        ''' Same steps as Parse, but returns False both on rejection and when doParse throws.
        ''' </summary>
        Public Function TryParse(answer As String, _
                                      shouldLength As Integer) As Boolean

            If Not bAnswerOk(answer, _
                             shouldLength) Then
                Return False
            End If
            Return Me.parseMethod(answer, _
                           shouldLength, _
                           False)
        End Function

        Private Function parseMethod(answer As String, _
                                     shouldLength As Integer, _
                                     throwOnError As Boolean) As Boolean
            ' bAnswerOk_upp replaces A only on its own local copy, so for range data with
            ' DecRange_ReplaceA2Null the replacement is repeated here before the text is stored
            ' and parsed, e.g. "A010A150" is kept and parsed as "00100150". uppData_nCharsValue
            ' keeps its coding on the companion, is not matched by this test, and gets its answer
            ' unchanged.
            If TypeOf (Me) Is uppData_Range AndAlso DirectCast(Me, uppData_Range).Coding_range = Core.Enums.UppRangeCoding.DecRange_ReplaceA2Null Then
                If answer IsNot Nothing Then
                    answer = answer.Replace("A", _
                                            "0")
                End If
            End If
            ' Stored before doParse so that a failing answer still shows in Answer and in
            ' ToString.
            Me.Answer = answer
            Try
                Me._curValue = Me.doParse(answer, _
                                      shouldLength)
            Catch ex As Exception
                If throwOnError Then
                    Throw ex
                Else
                    Return False
                End If
            End Try
            Return True
        End Function

        ''' <summary>
        ''' Returns a boxed Boolean from Integer.TryParse with its default style, so leading or
        ''' trailing spaces and a leading sign also pass, while values beyond the Integer range
        ''' fail; e.g. "00010150" passes as 10150.
        ''' </summary>
        Protected Function IsNummericDecAnswer(answer As String) _
            As Object

            Dim i As Integer = Nothing
            Return Integer.TryParse(answer, _
                                                i)
        End Function

        ''' <summary>
        ''' True when every character is 0-9 or upper-case A-F; lower-case letters fail, and an
        ''' empty string passes because the loop never runs.
        ''' </summary>
        Protected Function IsNummericHexAnswer(answer As String) _
            As Object

            Dim c As Char
            For i = 0 To answer.Length - 1
                c = answer(i)
                If IsNummericHexChar(c) = False Then
                    Return False
                End If
            Next
            Return True
        End Function

        Protected Function IsNummericDecChar(c As Char) _
            As Object

            If c >= "0" AndAlso _
                c <= "9" Then
            Else
                Return False
            End If
            Return True
        End Function

        Protected Function IsNummericHexChar(c As Char) _
            As Object

            If (c >= "0" AndAlso _
                c <= "9") Then
                Return True
            End If
            If (c >= "A" AndAlso _
                c <= "F") Then
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Left-pads the Hex text with zeros up to returnLength but never shortens a longer result,
        ''' e.g. 150 with length 4 gives "0096"; a negative Short gives the four hex digits of its
        ''' two's complement.
        ''' </summary>
        Protected Function ToHex(integerValue As Short, _
                                 returnLength As Integer) As String

            Dim s = Hex(integerValue)
            While s.Length < returnLength
                s = "0" & s
            End While
            Return s
        End Function

        Protected Function UIntegerToHex(integerValue As UInteger, _
                                          returnLength As Integer) As String

            Dim s = Hex(integerValue)
            While s.Length < returnLength
                s = "0" & s
            End While
            Return s
        End Function

        ''' <summary>
        ''' Pads the CStr text with leading zeros, e.g. 7 with length 4 gives "0007"; longer text is
        ''' not shortened.
        ''' </summary>
        Protected Function ToDec(integerValue As Integer, _
                                 returnLength As Integer) As String

            Dim s = CStr(integerValue)
            While s.Length < returnLength
                s = "0" & s
            End While
            Return s
        End Function

        ''' <summary>
        ''' Classes that can write a value override this; on any other class the call throws
        ''' NotSupportedException.
        ''' </summary>
        Public Overridable Function ToSend(newValue As Object) As String
            Throw New NotSupportedException
        End Function

#Region "Properties"

        ''' <summary>
        ''' The range companion built in the constructor; Nothing on a UppRangeData.
        ''' </summary>
        Public ReadOnly Property RangeUpp() As UppRangeData
            Get
                Return _uppRangeData
            End Get
        End Property

        ''' <summary>
        ''' Object returned by the last successful doParse and Nothing until then; the IsCurValue
        ''' properties below test its runtime type.
        ''' </summary>
        Public ReadOnly Property CurValue() As Object
            Get
                Return Me._curValue
            End Get
        End Property

        Public ReadOnly Property IsCurValueBoolean As Boolean
            Get
                Return TypeOf Me.CurValue Is Boolean
            End Get
        End Property

        Public ReadOnly Property IsCurValueString As Boolean
            Get
                Return TypeOf Me.CurValue Is String
            End Get
        End Property

        Public ReadOnly Property IsCurValueVersion As Boolean
            Get
                Return TypeOf Me.CurValue Is Version
            End Get
        End Property

        Public ReadOnly Property IsCurValueSingle As Boolean
            Get
                Return TypeOf Me.CurValue Is Single
            End Get
        End Property

        Public ReadOnly Property IsCurValueDate As Boolean
            Get
                Return TypeOf Me.CurValue Is Date
            End Get
        End Property

        Public ReadOnly Property IsCurValueRange As Boolean
            Get
                Return TypeOf Me.CurValue Is Core.Structures.Range
            End Get
        End Property

        Public ReadOnly Property IsCurValueArray As Boolean
            Get
                ' Also True for a String, since String implements IEnumerable, and for the String
                ' array that paData returns.
                Return TypeOf Me.CurValue Is Collections.IEnumerable
            End Get
        End Property

        Public ReadOnly Property IsCurValueStringArray As Boolean
            Get
                Return TypeOf Me.CurValue Is IEnumerable(Of String)
            End Get
        End Property

#End Region

    End Class

    ''' <summary>
    ''' ist synchron zu "deviceData_Range" (1..150 [°C]), und RangeUnit ("°C") kommt vom deviceData.RangeUnit
    ''' </summary>
    ''' <remarks></remarks>
    Public Class UppRangeData
        Inherits uppData_Range

        ''' <summary>
        ''' Owner whose command and content check this range object borrows.
        ''' </summary>
        Public UppData As UppData

#Region "Publics, Overrides"

        Public Overrides Function ToString() As String
            Return String.Format("{0}, {1}..{2}", _
                                 Me.GetType.Name, _
                                 Me.RangeF.Min, _
                                 Me.RangeF.Max)
        End Function

        ''' <summary>
        ''' MyBase.New runs UppData's constructor, which sees a UppRangeData and builds no further
        ''' companion; uppData_Range then sets Coding_range.
        ''' </summary>
        Public Sub New(uppData As UppData, _
                       coding_range As Core.Enums.UppRangeCoding)

            MyBase.New(coding_range)
            Me.UppData = uppData
        End Sub

#End Region

        Protected Friend Overrides Function bAnswerOk_upp(answer As String, _
                                                          shouldLength As Integer) As Boolean
            ' Delegates to the owner's check, so a range answer must meet the same rule as the
            ' owner's own answer; for an ocData owner that is the decimal rule of its companion's
            ' coding.
            Return Me.UppData.bAnswerOk_upp(answer, shouldLength)
        End Function
        Public Overrides ReadOnly Property CMD As String
            Get
                ' E.g. an ocData owner gives "oc?"; the answer is then read by the inherited
                ' uppData_Range.doParse into a RangeF.
                Return Me.UppData.CMD & "?"
            End Get
        End Property
    End Class

    ''' <summary>
    ''' abstrakte Basis-Klasse für Geräte-Bereichs-Parameter, ...
    ''' </summary>
    ''' <remarks>
    ''' "uD_R" gibt's naturgemäß nur für Geräte-Parameter, die ihre Werte als Bereich liefern müssen,
    ''' z.B.: Temperatur / Spannung / ... Bereich, welchen das Device messen kann
    ''' </remarks>
    Public MustInherit Class uppData_Range
        Inherits UppData

#Region "Publics, Overrides"

        ''' <summary>
        ''' Last parsed minimum and maximum, also returned by doParse as CurValue.
        ''' </summary>
        Public RangeF As Core.Structures.RangeF

        Public Overrides Function ToString() As String
            Return String.Format("{0}, {1}..{2}", _
                                 Me.GetType.Name, _
                                 Me.RangeF.Min, _
                                 Me.RangeF.Max)
        End Function

#End Region

        ''' <summary>
        ''' Chooses decimal or hex reading in bAnswerOk_upp, doParse and ToSend, and turns on the
        ''' A-to-0 step in parseMethod.
        ''' </summary>
        Protected Friend Coding_range As Core.Enums.UppRangeCoding

        Public Sub New(coding_range As Core.Enums.UppRangeCoding)
            MyBase.New(coding_range)
            Me.Coding_range = coding_range
        End Sub

        Protected Friend Overrides Function bAnswerOk_upp(answer As String, shouldLength As Integer) As Boolean
            ' The replacement changes only this parameter copy used for the check; parseMethod
            ' repeats it for the text it stores.
            If Coding_range = Core.Enums.UppRangeCoding.DecRange_ReplaceA2Null Then
                If answer IsNot Nothing Then
                    answer = answer.Replace("A", "0")
                End If
            End If
            ' A coding not listed here, such as None, reaches End Function without a Return and so
            ' yields False, which rejects the answer.
            Select Case Coding_range
                Case Core.Enums.UppRangeCoding.DecRange, _
                     Core.Enums.UppRangeCoding.DecRange_ReplaceA2Null
                    Return IsNummericDecAnswer(answer)

                Case Core.Enums.UppRangeCoding.HexRange
                    Return IsNummericHexAnswer(answer)
            End Select
        End Function

        Protected Friend Overrides Function doParse(answer As String, sLength As Integer) As Object

            ' DecRange_ReplaceA2Null and None leave d1 as Nothing, which concatenates as an empty
            ' string, so both read as decimal.
            Dim d1 As String = Nothing
            Select Case Coding_range
                Case Core.Enums.UppRangeCoding.DecRange
                    d1 = ""

                Case Core.Enums.UppRangeCoding.HexRange
                    d1 = "&H"
            End Select
            ' sLength comes from bAnswerOk; the first half of the answer is Min and the second
            ' half Max. The / gives a Double that is rounded to Integer on assignment, e.g. 8
            ' gives 4.
            Dim d2 As Integer = Me.sLength / 2
            Dim r1 As Core.Structures.RangeF
            ' With the &H prefix Val reads the digits as hex, e.g. "00010096" gives Min 1 and Max
            ' 150 under HexRange, but Min 1 and Max 96 under DecRange.
            r1.Min = Val(d1 & Mid(answer, 1, d2))
            r1.Max = Val(d1 & Mid(answer, d2 + 1, d2))
            ' Formatting with one decimal and assigning the string back rounds each bound to one
            ' decimal place.
            r1.Min = r1.Min.ToString("0.0") 'danach nochmal als Double
            r1.Max = r1.Max.ToString("0.0")
            Me.RangeF = r1
            Return Me.RangeF
        End Function

        Public Overrides Function ToSend(newValue As Object) As String
            If TypeOf newValue Is Core.Structures.RangeF Then
                ' Uses sLength from the last checked answer; before any answer has been checked it
                ' is 0, so both bounds are written without padding.
                Dim d2 As Integer = Me.sLength / 2

                ' Min and Max are converted to Short for ToHex, so they must lie within
                ' -32768..32767; e.g. Min 1 and Max 150 with sLength 8 give "00010096", or
                ' "00010150" under a decimal coding.
                If Coding_range = Core.Enums.UppRangeCoding.HexRange Then
                    Return String.Format("{0}{1}", _
                                         Me.ToHex(DirectCast(newValue, Core.Structures.RangeF).Min, _
                                                  d2), _
                                         Me.ToHex(DirectCast(newValue, Core.Structures.RangeF).Max, _
                                                  d2))
                Else
                    Return String.Format("{0}{1}", _
                                         Me.ToDec(DirectCast(newValue, Core.Structures.RangeF).Min, _
                                                  d2), _
                                         Me.ToDec(DirectCast(newValue, Core.Structures.RangeF).Max, _
                                                  d2))
                End If
            Else
                ' Any value that is not a RangeF yields an empty string.
                Return ""
            End If
        End Function

    End Class

    ''' <summary>
    ''' Fixes the coding to DecRange for subclasses that take no constructor argument.
    ''' </summary>
    Public MustInherit Class uppData_DecRange
        Inherits uppData_Range

        Public Sub New()
            MyBase.New(Core.Enums.UppRangeCoding.DecRange)
        End Sub

    End Class

    ''' <summary>
    ''' Fixes the coding to HexRange for subclasses that take no constructor argument.
    ''' </summary>
    Public MustInherit Class uppData_HexRange
        Inherits uppData_Range

        Public Sub New()
            MyBase.New(Core.Enums.UppRangeCoding.HexRange)
        End Sub

    End Class

    ''' <summary>
    ''' abstrakte Basis-Klasse für Upp-Daten, die als einzelne Zeichenkette 
    ''' </summary>
    ''' <remarks> 
    ''' beschreibt einen einzelnen Wert, der aus mehreren (fixen # von) Zeichen aufgebaut ist.
    ''' ev. auch min-/max- Bereich ...
    ''' </remarks>
    Public MustInherit Class uppData_nCharsValue
        Inherits UppData

#Region "Publics, Overrides"

        ''' <summary>
        ''' Used only by ToSend to set the digit count; incoming answers are measured against the
        ''' shouldLength the caller passes, not against this value.
        ''' </summary>
        Public CharCount As Integer                 'Anz. chars die der VALUE hat

#End Region

        ''' <summary>
        ''' coding_value goes to the range companion, and this class reads its coding back from
        ''' RangeUpp.Coding_range.
        ''' </summary>
        Public Sub New(charCount As Integer, _
                       coding_value As Core.Enums.UppRangeCoding)

            MyBase.New(coding_value)
            Me.CharCount = charCount
        End Sub

        Protected Friend Overrides Function bAnswerOk_upp(answer As String, _
                                                          shouldLength As Integer) As Boolean
            ' Changes only the local copy used for this check; doParse still receives the original
            ' text.
            If RangeUpp.Coding_range = Core.Enums.UppRangeCoding.DecRange_ReplaceA2Null Then
                If answer IsNot Nothing Then
                    answer = answer.Replace("A", "0")
                End If
            End If
            Select Case RangeUpp.Coding_range
                Case Core.Enums.UppRangeCoding.DecRange, _
                     Core.Enums.UppRangeCoding.DecRange_ReplaceA2Null

                    Return IsNummericDecAnswer(answer)

                Case Core.Enums.UppRangeCoding.HexRange
                    Return IsNummericHexAnswer(answer)

                ' Codings without a digit rule, such as None, accept any text.
                Case Else
                    Return True
            End Select
        End Function

        Public Overrides Function ToSend(newValue As Object) As String
            Select Case RangeUpp.Coding_range
                Case Core.Enums.UppRangeCoding.DecRange, _
                     Core.Enums.UppRangeCoding.DecRange_ReplaceA2Null
                    ' Builds a format of CharCount zeros, at least one, e.g. "00" for CharCount 2.
                    Dim dec_format As String = "0"
                    While dec_format.Length < CharCount
                        dec_format = dec_format & "0"
                    End While
                    ' Val reads the leading number of newValue's text, and the result is rounded
                    ' to Integer; e.g. 5 with CharCount 2 gives "05".
                    Dim i As Integer = Val(newValue)
                    ToSend = i.ToString(dec_format)
                    If RangeUpp.Coding_range = Core.Enums.UppRangeCoding.DecRange_ReplaceA2Null Then
                        ' The A goes in front of the padded digits, e.g. 5 with CharCount 2 gives
                        ' "A05", three characters in all.
                        ToSend = "A" & ToSend
                    End If
                    Return ToSend

                Case Core.Enums.UppRangeCoding.HexRange
                    ' Val's Double becomes a Short for ToHex, e.g. 26 with CharCount 2 gives "1A".
                    Return ToHex(Val(newValue), CharCount)

                Case Else
                    ' Any other coding sends the value's text unchanged.
                    Return CStr(newValue)
            End Select
        End Function

    End Class

#Region "Der ganze Rest bis zum Ende der Datei ist AUTO-generiert, NICHT direkt bearbeiten!"

    ''' <summary>
    ''' Reuses ocData's two-digit decimal check and parse, and only swaps the command text.
    ''' </summary>
    Public Class osData
        Inherits ocData
        Public Overrides ReadOnly Property CMD() As String
            Get
                Return "os"
            End Get
        End Property
    End Class

    Public Class bnData
        Inherits UppData
        Public DeviceArticleNumber As Integer
        Public Sub New()
            MyBase.New(Core.Enums.UppRangeCoding.HexRange)
        End Sub
        Protected Friend Overrides Function bAnswerOk_upp(answer As String, shouldLength As Integer) As Boolean
            Return IsNummericHexAnswer(answer)
        End Function
        Protected Friend Overrides Function doParse(answer As String, sLength As Integer) As Object
            ' Reads the whole answer as one hex number, e.g. "1A2B" gives 6699.
            DeviceArticleNumber = Val("&H" & answer)
            Return DeviceArticleNumber
        End Function
        Public Overrides ReadOnly Property CMD() As String
            Get
                Return "bn"
            End Get
        End Property
    End Class

    <DebuggerDisplay("{ToString}")> _
    Public Class ipData
        Inherits UppData
        Public ip As String
        Public Sub New()
            MyBase.New(Core.Enums.UppRangeCoding.None)
        End Sub
        Protected Friend Overrides Function bAnswerOk_upp(answer As String, shouldLength As Integer) As Boolean
            Return True
        End Function
        Protected Friend Overrides Function doParse(answer As String, sLength As Integer) As Object
            ' Keeps the trimmed answer text as it is; it does not turn hex back into dotted form.
            ip = Trim(answer)
            Return ip
        End Function
        Public Overrides Function ToSend(newValue As Object) As String
            If (newValue Is Nothing) Then
                newValue = ""
            End If
            Dim ipArr As String() = CStr(newValue).Split(New Char() {"."c})
            Dim s0 = ""
            Dim s1 = ""
            Dim s2 = ""
            Dim s3 = ""
            If ipArr.Length > 0 AndAlso IsNumeric(ipArr(0)) Then s0 = Hex(ipArr(0))
            If ipArr.Length > 1 AndAlso IsNumeric(ipArr(1)) Then s1 = Hex(ipArr(1))
            If ipArr.Length > 2 AndAlso IsNumeric(ipArr(2)) Then s2 = Hex(ipArr(2))
            If ipArr.Length > 3 AndAlso IsNumeric(ipArr(3)) Then s3 = Hex(ipArr(3))
            While s0.Length < 2
                s0 = "0" & s0
            End While
            While s1.Length < 2
                s1 = "0" & s1
            End While
            While s2.Length < 2
                s2 = "0" & s2
            End While
            While s3.Length < 2
                s3 = "0" & s3
            End While
            Return String.Format("{0}{1}{2}{3}", s0, s1, s2, s3)
        End Function
        Public Overrides ReadOnly Property CMD() As String
            Get
                Return "ip"
            End Get
        End Property
    End Class

    <DebuggerDisplay("{ToString}")> _
    Public Class naData
        Inherits UppData
        Public DeviceName As String
        Public Sub New()
            MyBase.New(Core.Enums.UppRangeCoding.None)
        End Sub
        Protected Friend Overrides Function bAnswerOk_upp(answer As String, shouldLength As Integer) As Boolean
            Return True
        End Function
        Protected Friend Overrides Function doParse(answer As String, sLength As Integer) As Object
            DeviceName = Trim(answer)
            Return DeviceName
        End Function
        Public Overrides ReadOnly Property CMD() As String
            Get
                Return "na"
            End Get
        End Property
    End Class

    Public Class ocData
        Inherits uppData_nCharsValue
        Public SensorCount As Integer
        Public Sub New()
            MyBase.New(2, Core.Enums.UppRangeCoding.DecRange)
        End Sub
        Protected Friend Overrides Function doParse(answer As String, sLength As Integer) As Object
            ' The answer has already passed the decimal check, so Integer.Parse reads the count,
            ' e.g. "04" gives 4.
            SensorCount = Integer.Parse(answer)
            Return SensorCount
        End Function
        Public Overrides ReadOnly Property CMD() As String
            Get
                Return "oc"
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Sends the same "ve" command as veData, but keeps all three parts as text and returns them
    ''' together as a String array.
    ''' </summary>
    Public Class paData
        Inherits UppData
        Public ID As String
        Public Month As String
        Public Year As String
        Public Sub New()
            MyBase.New(Core.Enums.UppRangeCoding.DecRange)
        End Sub
        Protected Friend Overrides Function bAnswerOk_upp(answer As String, shouldLength As Integer) As Boolean
            Return IsNummericDecAnswer(answer)
        End Function
        Protected Friend Overrides Function doParse(answer As String, sLength As Integer) As Object
            ID = Mid(answer, 1, 2)
            Month = Mid(answer, 3, 2)
            Year = Mid(answer, 5, 2)
            ' Two-digit years below 70 count as 20xx and the rest as 19xx, e.g. "120523" gives ID
            ' "12", Month "05" and Year "2023", while a year "99" gives "1999".
            If Val(Year) < 70 Then
                Year = "20" & Val(Year).ToString("00")
            Else
                Year = "19" & Val(Year).ToString("00")
            End If
            Month = Val(Month).ToString("00")
            Return New String() {ID, Me.Month, Year}
        End Function
        Public Overrides ReadOnly Property CMD() As String
            Get
                Return "ve"
            End Get
        End Property
    End Class

    Public Class snData
        Inherits uppData_nCharsValue
        Public DeviceSerialNumber As Integer
        Public Sub New()
            ' Five-digit decimal serial number; ToSend pads to five digits.
            MyBase.New(5, Core.Enums.UppRangeCoding.DecRange)
        End Sub
        Protected Friend Overrides Function doParse(answer As String, sLength As Integer) As Object
            DeviceSerialNumber = Integer.Parse(answer)
            Return DeviceSerialNumber
        End Function
        Public Overrides ReadOnly Property CMD() As String
            Get
                Return "sn"
            End Get
        End Property
    End Class

    Public Class veData
        Inherits UppData
        Public DeviceID As Integer
        Public Month As String
        Public Year As String
        Public Sub New()
            MyBase.New(Core.Enums.UppRangeCoding.DecRange)
        End Sub
        Protected Friend Overrides Function bAnswerOk_upp(answer As String, shouldLength As Integer) As Boolean
            Return IsNummericDecAnswer(answer)
        End Function
        Protected Friend Overrides Function doParse(answer As String, sLength As Integer) As Object
            ' Same split and year rule as paData, but the first two digits become the Integer
            ' DeviceID, which is all that CurValue receives; Month and Year are kept only in the
            ' fields.
            DeviceID = Val(Mid(answer, 1, 2))
            Month = Mid(answer, 3, 2)
            Year = Mid(answer, 5, 2)
            If Val(Year) < 70 Then
                Year = "20" & Val(Year).ToString("00")
            Else
                Year = "19" & Val(Year).ToString("00")
            End If
            Month = Val(Month).ToString("00")
            Return DeviceID
        End Function
        Public Overrides ReadOnly Property CMD() As String
            Get
                Return "ve"
            End Get
        End Property
    End Class

    Partial Public Class vsData
        Inherits UppData
        Public FirmwareVersion As Version
        Public ReleaseDate As Date
        Public Sub New()
            MyBase.New(Core.Enums.UppRangeCoding.DecRange)
        End Sub
        Protected Friend Overrides Function bAnswerOk_upp(answer As String, shouldLength As Integer) As Boolean
            ' Characters 1-8 hold the version and 10-14 the month.year; the character between them
            ' is not checked. A short answer makes Mid return less text, so the splits below miss
            ' parts and the check fails.
            Dim sVsImNummer As String() = New String() {Mid(answer, 1, 8), Mid(answer, 10, 5)}
            If sVsImNummer.Length = 2 Then
                Dim Vs2 As String() = sVsImNummer(0).Split(New Char() {"."c})
                Dim Date2 As String() = sVsImNummer(1).Split(New Char() {"."c})
                ' Needs exactly three version parts and two date parts, each passing
                ' IsNummericDecAnswer.
                If (Vs2.Length = 3 AndAlso Date2.Length = 2) Then
                    For Each s In Vs2
                        If IsNummericDecAnswer(s) = False Then
                            Return False
                        End If
                    Next
                    For Each s In Date2
                        If IsNummericDecAnswer(s) = False Then
                            Return False
                        End If
                    Next
                    Return True
                Else
                    Return False
                End If
            Else
            End If
        End Function
        ''' <summary>
        ''' "01.02.03 12.21" gives version 1.2.3 and release date December 2021; a date that is no
        ''' month and year stays Date.MinValue.
        ''' </summary>
        Protected Friend Overrides Function doParse(answer As String, sLength As Integer) As Object
            Dim v As String() = Mid(answer, 1, 8).Split("."c)
            Dim d As String() = Mid(answer, 10, 5).Split("."c)
            FirmwareVersion = New Version(CInt(v(0)), CInt(v(1)), CInt(v(2)))
            ReleaseDate = Date.MinValue
            ' Only month and year arrive, so the day is 1, and the two-digit year always lands in
            ' 2000-2099, without the 70 cutoff of paData and veData.
            If CInt(d(0)) >= 1 AndAlso CInt(d(0)) <= 12 Then ReleaseDate = New Date(2000 + CInt(d(1)), CInt(d(0)), 1)
            Return FirmwareVersion
        End Function
        Public Overrides ReadOnly Property CMD() As String
            Get
                Return "vs"
            End Get
        End Property
    End Class

    Public Class brData
        Inherits uppData_nCharsValue
        Public DeviceBaudrate As Core.Enums.Baudrate
        Public Sub New()
            MyBase.New(1, Core.Enums.UppRangeCoding.DecRange)
        End Sub
        Protected Friend Overrides Function doParse(answer As String, sLength As Integer) As Object
            Dim di As Integer = Val(answer)
            ' The digit indexes ComPort.BaudrateArray; an index past the end of the table stores
            ' -1 instead.
            If di < Core.Classes.ComPort.BaudrateArray.Length Then
                DeviceBaudrate = Core.Classes.ComPort.BaudrateArray(di)
            Else
                DeviceBaudrate = -1
            End If
            Return DeviceBaudrate
        End Function
        Public Overrides ReadOnly Property CMD() As String
            Get
                Return "br"
            End Get
        End Property
    End Class

    Public Class fhData
        Inherits uppData_nCharsValue
        Public TemperatureUnit As String
        Public Sub New()
            MyBase.New(1, Core.Enums.UppRangeCoding.DecRange)
        End Sub
        Protected Friend Overrides Function doParse(answer As String, sLength As Integer) As Object
            ' Only "0" and "1" are mapped; any other digit leaves TemperatureUnit at its earlier
            ' value, which is Nothing on a new instance.
            If answer.StartsWith("0") Then
                TemperatureUnit = chrC
            ElseIf answer.StartsWith("1") Then
                TemperatureUnit = chrF
            End If
            Return TemperatureUnit
        End Function
        '*** private Const's
        Private Const chrC = "°C"
        Private Const chrF = "°F"
        Public Overrides ReadOnly Property CMD() As String
            Get
                Return "fh"
            End Get
        End Property
    End Class

    Public Class gaData
        Inherits uppData_nCharsValue
        Public DeviceAddress As String
        Public Sub New()
            MyBase.New(2, Core.Enums.UppRangeCoding.DecRange)
        End Sub
        Protected Friend Overrides Function doParse(answer As String, sLength As Integer) As Object
            ' Rewrites the number as two digits, e.g. an answer "7" gives "07".
            DeviceAddress = Val(answer).ToString("00")
            Return DeviceAddress
        End Function
        Public Overrides ReadOnly Property CMD() As String
            Get
                Return "ga"
            End Get
        End Property
    End Class

    Public Class inData
        Inherits uppData_nCharsValue
        Public [Interface] As Core.Enums.ParamDeviceInterface
        Public Sub New()
            MyBase.New(1, Core.Enums.UppRangeCoding.DecRange)
        End Sub
        Protected Friend Overrides Function doParse(answer As String, sLength As Integer) As Object
            ' The digit is stored as the enum value with the same number.
            [Interface] = Val(answer)
            Return [Interface]
        End Function
        Public Overrides ReadOnly Property CMD() As String
            Get
                Return "in"
            End Get
        End Property
    End Class

    Public Class obData
        Inherits uppData_nCharsValue
        Public OpMode As Core.Enums.Param600OpMode
        Public Sub New()
            MyBase.New(1, Core.Enums.UppRangeCoding.DecRange)
        End Sub
        Protected Friend Overrides Function doParse(answer As String, sLength As Integer) As Object
            ' 0, 1 and 2 map to the three named modes, and any other text maps to UNKNOWN.
            If answer.StartsWith("0") Then
                OpMode = Core.Enums.Param600OpMode.SLOW
            ElseIf answer.StartsWith("1") Then
                OpMode = Core.Enums.Param600OpMode.STANDARD
            ElseIf answer.StartsWith("2") Then
                OpMode = Core.Enums.Param600OpMode.OVERDRIVE
            Else
                OpMode = Core.Enums.Param600OpMode.UNKNOWN
            End If
            Return OpMode
        End Function
        Public Overrides ReadOnly Property CMD() As String
            Get
                Return "ob"
            End Get
        End Property
    End Class

    Public Class roData
        Inherits uppData_nCharsValue
        Public DisplayRotation As Core.Enums.Param600DisplayRotation
        Public Sub New()
            MyBase.New(1, Core.Enums.UppRangeCoding.DecRange)
        End Sub
        Protected Friend Overrides Function doParse(answer As String, sLength As Integer) As Object
            ' Anything other than 0, 1 or 2 reads as R270.
            If answer.StartsWith("0") Then
                DisplayRotation = Core.Enums.Param600DisplayRotation.R0
            ElseIf answer.StartsWith("1") Then
                DisplayRotation = Core.Enums.Param600DisplayRotation.R90
            ElseIf answer.StartsWith("2") Then
                DisplayRotation = Core.Enums.Param600DisplayRotation.R180
            Else
                DisplayRotation = Core.Enums.Param600DisplayRotation.R270
            End If
            Return DisplayRotation
        End Function
        Public Overrides Function ToSend(newValue As Object) As String
            ' Sends the rounded number without padding, e.g. 2 gives "2"; this replaces the
            ' CharCount-based format of the base ToSend.
            Return CInt(Val(newValue)).ToString("0")
        End Function
        Public Overrides ReadOnly Property CMD() As String
            Get
                Return "ro"
            End Get
        End Property
    End Class

    Public Class lkData
        Inherits uppData_nCharsValue
        Public LockState As Core.Enums.ParamKeyLock
        Public Sub New()
            MyBase.New(1, Core.Enums.UppRangeCoding.DecRange)
        End Sub
        Protected Friend Overrides Function doParse(answer As String, sLength As Integer) As Object
            ' The digit becomes the enum value with the same number.
            LockState = Integer.Parse(answer)
            Return LockState
        End Function
        Public Overrides ReadOnly Property CMD() As String
            Get
                Return "lk"
            End Get
        End Property
    End Class

    <DebuggerDisplay("{ToString}")> _
    Public Class bzData
        Inherits UppData
        Public Text As String
        Public Sub New()
            MyBase.New(Core.Enums.UppRangeCoding.DecRange)
        End Sub
        Protected Friend Overrides Function bAnswerOk_upp(answer As String, shouldLength As Integer) As Boolean
            Return True
        End Function
        Protected Friend Overrides Function doParse(answer As String, sLength As Integer) As Object
            Text = Trim(answer)
            Return Text
        End Function
        Public Overrides Function ToSend(newValue As Object) As String
            ' Free text is sent as it is, with no length or character rule.
            Return CStr(newValue)
        End Function
        Public _sensor_nr As Integer = 0
        Public _vs As Single = 0
        Public Overrides ReadOnly Property CMD() As String
            Get
                ' A zero _sensor_nr, or a _vs of at least 0.28, keeps "bz"; otherwise "na" is
                ' used, e.g. _sensor_nr 2 with _vs 0.27 gives "na".
                If Me._sensor_nr = 0 Then Return "bz"
                If Me._vs >= 0.28F Then Return "bz"
                Return "na"
            End Get
        End Property
    End Class

    Public Class tgData
        Inherits UppData
        Public State As Integer
        Public AvgTemp As Single
        Public TimeSpan As Single
        Public Sub New()
            MyBase.New(Core.Enums.UppRangeCoding.DecRange)
        End Sub
        Protected Friend Overrides Function bAnswerOk_upp(s As String, _
                                                          shouldLength As Integer) As Boolean

            ' Accepts only 0-9 and upper-case A-F, the same rule as IsNummericHexChar written out
            ' inline; an empty answer is already turned away by bAnswerOk.
            For Each c In s
                If Not (c >= "0" AndAlso c <= "9") AndAlso _
                    Not (c >= "A" AndAlso c <= "F") Then
                    Return False
                End If
            Next
            Return True
        End Function
        Protected Friend Overrides Function doParse(answer As String, sLength As Integer) As Object
            ' Layout, all hex: character 1 is State, characters 2-4 a time in tenths, characters
            ' 5-8 the average temperature in tenths; e.g. "103C00FA" gives State 1, TimeSpan 6.0
            ' and AvgTemp 25.0.
            State = Val("&H" & Mid(answer, 1, 1))
            TimeSpan = Val("&H" & Mid(answer, 2, 3)) / 10
            ' Formatting with one decimal and assigning the string back rounds the value to one
            ' decimal place.
            TimeSpan = TimeSpan.ToString("0.0") 'dann als Single!!!
            AvgTemp = Val("&H" & Mid(answer, 5, 4)) / 10
            AvgTemp = AvgTemp.ToString("0.0") 'dann als Single!!!
            ' Only AvgTemp becomes CurValue; State and TimeSpan are available only through the
            ' fields.
            Return AvgTemp
        End Function
        Public Overrides ReadOnly Property CMD() As String
            Get
                Return "tg"
            End Get
        End Property
    End Class

#End Region

End Namespace
