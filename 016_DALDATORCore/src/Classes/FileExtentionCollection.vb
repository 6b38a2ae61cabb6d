' Holds a list of FileExtention entries and converts between it and a Windows Forms style filter
' string, whose description and pattern parts alternate and are joined by |. The string
' constructor parses such a filter into entries, and Filter joins each entry's own filter part
' back together. FilterAll adds one combined entry that matches every listed extension. ToString
' and the widening conversion to String both return Filter, so a collection can be passed wherever
' a filter string is expected.
Imports System.Diagnostics
Imports DALDATOR.Core.Structures

Namespace Classes
    <DebuggerNonUserCode()> _
    <DebuggerDisplay("{ToString}")> _
    Public Class FileExtentionCollection
        Inherits Generic.List(Of FileExtention)

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(vFileExtentionArray As FileExtention())
            MyBase.New()
            AddRange(vFileExtentionArray)
        End Sub

        ''' <summary>
        ''' A null filter throws; an empty one splits into a single part, so the loop does not run
        ''' and the collection stays empty.
        ''' </summary>
        Public Sub New(vFilterString As String)
            MyBase.New()

            If vFilterString Is Nothing Then Throw New ExNullParamException("FilterString")

            Dim vArray As String() = vFilterString.Split("|"c)
            If vArray.Length = 0 Then Exit Sub


            ' Walks the parts in pairs, with the description at i-1 and the pattern at i; a
            ' trailing part without a pattern is ignored, so A|*.avi|B gives one entry.
            For i As Integer = 1 To vArray.Length - 1 Step 2
                Dim strTextArray As String() = vArray(i - 1).Split("("c)
                If strTextArray.Length < 1 Then Continue For

                ' The description is cut at its first ( and trailing spaces are removed, so Videos
                ' (*.avi) becomes Videos.
                Dim formatedText As String = strTextArray(0).TrimEnd()
                Dim vFileExt As New FileExtention
                ' Patterns are matched case-insensitively against *. plus the lowercased enum
                ' name; a pattern that matches no case still adds the default FileExtention built
                ' above.
                Select Case vArray(i).ToLower
                    Case "*.*"
                        vFileExt = New FileExtention(Enums.FileExtention.All, formatedText)
                    Case "*." & Enums.FileExtention.Avi.ToString.ToLower
                        vFileExt = New FileExtention(Enums.FileExtention.Avi, formatedText)
                    Case "*." & Enums.FileExtention.RoiProj.ToString.ToLower
                        vFileExt = New FileExtention(Enums.FileExtention.RoiProj, formatedText)
                    Case "*." & Enums.FileExtention.TiD.ToString.ToLower
                        vFileExt = New FileExtention(Enums.FileExtention.TiD, formatedText)
                    Case "*." & Enums.FileExtention.TiR.ToString.ToLower
                        vFileExt = New FileExtention(Enums.FileExtention.TiR, formatedText)
                    Case "*." & Enums.FileExtention.Zip.ToString.ToLower
                        vFileExt = New FileExtention(Enums.FileExtention.Zip, formatedText)
                    Case "*." & Enums.FileExtention.i12.ToString.ToLower
                        vFileExt = New FileExtention(Enums.FileExtention.i12, formatedText)
                    Case "*." & Enums.FileExtention.i14.ToString.ToLower
                        vFileExt = New FileExtention(Enums.FileExtention.i14, formatedText)
                End Select
                Add(vFileExt)
            Next

        End Sub

        Public ReadOnly Property Filter As String
            Get
                ' Starts as Nothing, so an empty collection returns Nothing rather than an empty
                ' string.
                Dim vFilterString As String = Nothing
                For i As Integer = 0 To Me.Count - 1
                    vFilterString += IIf(i = 0, "", "|") + Me(i).Filter
                Next i
                Return vFilterString
            End Get
        End Property

        Public ReadOnly Property FilterAll As String
            Get
                ' With one entry or none, an All entry would add nothing, so the plain filter is
                ' returned.
                If Me.Count <= 1 Then
                    Return Filter
                End If

                ' Template whose {0} and {1} are filled one extension at a time; each Format call
                ' writes the placeholder back in so the next pass can extend it.
                Dim strFilterAll As String = "All ({0})|{1}"
                Dim displaySeparator As String = Nothing
                Dim patternSeparator As String = Nothing

                For i As Integer = 0 To Me.Count - 1
                    If i > 0 Then
                        displaySeparator = ", "
                        patternSeparator = ";"
                    End If
                    Dim vExt As String = Me(i).Extention.ToString
                    ' For two items whose Extention text is A and B, pass 0 gives All
                    ' (*.A{0})|*.A{1}, and pass 1 gives All (*.A, *.B{0})|*.A;*.B{1}.
                    strFilterAll = String.Format(strFilterAll, displaySeparator & "*." & vExt + "{0}", patternSeparator & "*." & vExt + "{1}")
                Next i

                ' Removes the remaining placeholders, giving All (*.A, *.B)|*.A;*.B, which is
                ' appended after the individual entries.
                strFilterAll = String.Format(strFilterAll, "", "")

                Return Filter + "|" + strFilterAll
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return Filter
        End Function

        Public Shared Widening Operator CType(obj As FileExtentionCollection) As String
            Return obj.Filter
        End Operator

    End Class
End Namespace
