' Holds a list of file-extension entries and converts between them and a Windows Forms dialog
' filter string. One constructor parses a filter string into entries. Filter joins the entries
' back into a filter. FilterAll adds a combined "All" pair that lists every extension. ToString
' and the implicit conversion to String both return Filter, so the collection can be assigned
' directly wherever a filter string is expected.
Imports System.ComponentModel
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Core.Enums

Namespace Classes

<DebuggerNonUserCode()> _
<DebuggerDisplay("{ToString}")> _
Public Class FileExtentionCollection : Inherits Generic.List(Of Structures.FileExtention)

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal vFileExtentionArray() As Structures.FileExtention)
        MyBase.New()
        AddRange(vFileExtentionArray)
    End Sub

    ''' <summary>
    ''' Parses "description|pattern|description|pattern…" pairs. A null string throws, and an empty
    ''' string yields one empty part, so the loop never runs and the collection stays empty.
    ''' </summary>
    Public Sub New(ByVal vFilterString As String)
        MyBase.New()
        If vFilterString Is Nothing Then Throw New ExNullParamException("FilterString")
        ' Bsp.: Bewegungen (*.xxx)|*.xxx|Alle Dateien (*.*)|*.*
        Dim vFilters() As String = vFilterString.split("|"c)
        If (vFilters.Length = 0) Then Exit Sub
        For I = 1 To vFilters.Length - 1 Step 2
            Dim vExtentions() As String = vFilters(I - 1).split("("c)
            If (vExtentions.Length < 1) Then Continue For
            ' Keeps the text before the first "(" and trims the end, so "Video (*.avi)" becomes
            ' "Video".
            Dim vFiler As String = vExtentions(0).TrimEnd
            Dim vFileExtention As Structures.FileExtention
            vFileExtention = New Structures.FileExtention
            ' Matches the pattern case-insensitively against "*.*" and against "*." plus each enum
            ' name in lower case, for example "*.roiproj". A pattern that matches no case, or one
            ' that lists several extensions such as "*.avi;*.zip", leaves the default-constructed
            ' value.
            Select Case vFilters(I).ToLower
                Case "*.*" : vFileExtention = New Structures.FileExtention(Enums.FileExtention.All, vFiler)
                Case "*." & Enums.FileExtention.Avi.ToString.ToLower : vFileExtention = New Structures.FileExtention(Enums.FileExtention.Avi, vFiler)
                Case "*." & Enums.FileExtention.RoiProj.ToString.ToLower : vFileExtention = New Structures.FileExtention(Enums.FileExtention.RoiProj, vFiler)
                Case "*." & Enums.FileExtention.TiD.ToString.ToLower : vFileExtention = New Structures.FileExtention(Enums.FileExtention.TiD, vFiler)
                Case "*." & Enums.FileExtention.TiR.ToString.ToLower : vFileExtention = New Structures.FileExtention(Enums.FileExtention.TiR, vFiler)
                Case "*." & Enums.FileExtention.Zip.ToString.ToLower : vFileExtention = New Structures.FileExtention(Enums.FileExtention.Zip, vFiler)
                Case "*." & Enums.FileExtention.i12.ToString.ToLower : vFileExtention = New Structures.FileExtention(Enums.FileExtention.i12, vFiler)
                Case "*." & Enums.FileExtention.i14.ToString.ToLower : vFileExtention = New Structures.FileExtention(Enums.FileExtention.i14, vFiler)
            End Select
            ' Every pair adds exactly one entry, including unmatched ones, so the count always
            ' equals the number of complete pairs.
            Add(vFileExtention)
        Next I
    End Sub

    Public ReadOnly Property Filter As String
        Get
            Dim vResult As String = Nothing
            Dim vLastIndex As Integer = Count - 1
            ' Joins each entry's own Filter with "|" and no separator before the first one. An
            ' empty collection returns Nothing, not an empty string.
            For I = 0 To vLastIndex : vResult += IIf(I = 0, "", "|") + Me(i).Filter : Next I
            Return vResult
        End Get
    End Property

    ''' <summary>
    ''' With two or more entries, appends one extra pair that covers every extension. With zero or
    ''' one entry, it returns Filter unchanged.
    ''' </summary>
    Public ReadOnly Property FilterAll As String
        Get
            If Count <= 1 Then Return Filter
            Dim vResult As String = "All ({0})|{1}"
            Dim vExtentionen As String = Nothing
            Dim vswchExtentionen As String = Nothing
            Dim vLastIndex As Integer = Count - 1
            For I = 0 To vLastIndex
                If I > 0 Then : vExtentionen = ", " : vswchExtentionen = ";" : End If
                Dim vExtention As String = Me(I).Extention.ToString
                ' Each pass fills {0} and {1} with the next extension followed by fresh {0} and
                ' {1} placeholders, so the template grows. For entries Avi and Zip: "All
                ' (*.Avi{0})|*.Avi{1}", then "All (*.Avi, *.Zip{0})|*.Avi;*.Zip{1}".
                vResult = String.Format(vResult, vExtentionen + "*." + vExtention + "{0}", vswchExtentionen + "*." + vExtention + "{1}")
            Next I
            ' Replaces the placeholders left over from the last pass with empty strings, giving
            ' "All (*.Avi, *.Zip)|*.Avi;*.Zip".
            vResult = String.Format(vResult, "", "")
            Return Filter + "|" + vResult
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return Filter
    End Function


    ''' <summary>
    ''' Lets a FileExtentionCollection be passed wherever a String is expected, such as a file
    ''' dialog's Filter.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As FileExtentionCollection) As String
        Return obj.Filter
    End Operator

End Class

End Namespace
