' Value type that pairs a file extension, stored as an enum, with a description. It turns them
' into a file-dialog filter entry and a display text. When an extension string maps to Unknown or
' -1 in the enum, the constructors build both strings at once from the raw extension. Filter and
' DisplayText return those stored strings first, and otherwise build text from the enum member
' name.
Namespace Structures
'''<summary>Kapselt die Eigenschaften einer möglichen Datei-Endung</summary>
<System.Diagnostics.DebuggerDisplay("{ToString}")> _
Public Structure FileExtention
    'Die Endung
    Friend ReadOnly _Extention As Enums.FileExtention
    'Die Beschreibung
    Friend ReadOnly _Description As String

    Friend ReadOnly _FileFilter_ctr As String
    Friend ReadOnly _DisplayText_ctr As String


    ''' <summary>
    ''' The description is the file name without its extension. For example, if "C:\a\Report.xyz"
    ''' maps to Unknown, the filter becomes "Report (*.xyz)|*.xyz" and the display text becomes
    ''' "Report (*.xyz)".
    ''' </summary>
    Public Sub New(ByVal [file] As String)
        Me._Extention = Classes.FileEx.GetFileExtention([file])
        Me._Description = System.IO.Path.GetFileNameWithoutExtension([file])

        Select Case (Me._Extention)
            Case CType(-1, Enums.FileExtention), Enums.FileExtention.Unknown
                Dim strExtention As String = System.IO.Path.GetExtension([file])
                ' When the file has no extension, both stored strings stay Nothing, and Filter and
                ' DisplayText fall back to the enum-based rules.
                If String.IsNullOrEmpty(strExtention) Then Exit Select
                strExtention = strExtention.Replace(".", vbNullString)
                Me._FileFilter_ctr = String.Format("{0} (*.{1})|*.{1}", Me.Description, strExtention)
                Me._DisplayText_ctr = String.Format("{0} (*.{1})", Me.Description, strExtention)
        End Select
    End Sub

    ''' <summary>
    ''' The extension argument may be a bare ".xyz" or a file name or path. A bare "xyz" without a
    ''' dot gives an empty result from GetExtension, so no stored strings are built.
    ''' </summary>
    Public Sub New(ByVal extention As String, ByVal description As String)
        Me._Extention = Classes.FileEx.GetFileExtention(extention)
        Me._Description = description

        Select Case (Me._Extention)
            Case CType(-1, Enums.FileExtention), Enums.FileExtention.Unknown
                Dim strExtention As String
                If (extention.StartsWith(".")) Then
                    strExtention = extention
                Else
                    strExtention = System.IO.Path.GetExtension(extention)
                End If
                If String.IsNullOrEmpty(strExtention) Then Exit Select
                ' Mid is 1-based, so starting at position 2 drops the leading dot: ".xyz" becomes
                ' "xyz".
                If (strExtention.StartsWith(".")) Then strExtention = Mid(strExtention, 2, strExtention.Length - 1)
                Me._FileFilter_ctr = String.Format("{0} (*.{1})|*.{1}", Me.Description, strExtention)
                Me._DisplayText_ctr = String.Format("{0} (*.{1})", Me.Description, strExtention)
        End Select
    End Sub

    ''' <summary>
    ''' This constructor leaves the stored strings as Nothing, so Filter and DisplayText are always
    ''' built from the enum value.
    ''' </summary>
    Public Sub New(ByVal vExtention As Enums.FileExtention, ByVal vDescription As String)
        Me._Extention = vExtention
        Me._Description = vDescription
    End Sub
    ''' <summary>
    ''' The enum member's name is passed as text to FileEx.ReplaceExtension.
    ''' </summary>
    Public Function ReplaceFileExtension(ByVal [file] As String) As String
        Return Classes.FileEx.ReplaceExtension([file], Me.Extention.ToString)
    End Function

    Public ReadOnly Property Description() As String
        <System.Diagnostics.DebuggerNonUserCode()> _
        Get
            Return _Description
        End Get
    End Property
    Public ReadOnly Property Extention() As Enums.FileExtention
        <System.Diagnostics.DebuggerNonUserCode()> _
        Get
            Return _Extention
        End Get
    End Property
    ''' <summary>
    ''' Checks are made in this order: stored string; Unknown gives an empty string; All gives
    ''' "All|*.*"; anything else gives "Description (*.Name)|*.Name", using the member name exactly
    ''' as declared.
    ''' </summary>
    Public ReadOnly Property Filter() As String
        Get
            If Not (String.IsNullOrEmpty(Me._FileFilter_ctr)) Then Return Me._FileFilter_ctr
            If (Extention = Enums.FileExtention.Unknown) Then Return String.Empty
            If (Extention = Enums.FileExtention.All) Then
                Return "All|*.*"
            Else
                Return String.Format("{0} (*.{1})|*.{1}", Me.Description, Me.Extention)
            End If
        End Get
    End Property
    ''' <summary>
    ''' Follows the same order as Filter, except that All gives an empty string here rather than a
    ''' pattern.
    ''' </summary>
    Public ReadOnly Property DisplayText() As String
        Get
            If Not (String.IsNullOrEmpty(Me._DisplayText_ctr)) Then Return Me._DisplayText_ctr
            If (Extention = Enums.FileExtention.Unknown) Then Return String.Empty
            If (Extention = Enums.FileExtention.All) Then
                Return String.Empty
            Else
                Return String.Format("{0} (*.{1})", Me.Description, Me.Extention.ToString)
            End If
        End Get
    End Property

    ''' <summary>
    ''' DebuggerDisplay and any list that shows this value use DisplayText, so an All or Unknown
    ''' entry shows as empty.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.DisplayText
    End Function
End Structure
End Namespace
