' Holds one set of translated strings, keyed by field name, read from one or more tab-separated
' text files and written back to one file. Loading clears all state and merges every listed file
' into one shared collection, where the first occurrence of a name wins. It then takes the name,
' culture and image from special keys in that collection. Get and Set read and change the same
' collection, and Save writes it out through a temporary file. IsLoading and IsSaving are true
' only while those operations run.
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.INTERFACEs
Imports System.IO
Imports System.Globalization
Imports System.Drawing
Imports DALDATOR.Framework.Core.Helper
Imports System.Runtime.InteropServices

Namespace Classes

    ''' <summary>
    ''' Export language
    ''' TAB getrennt
    ''' 
    ''' Feldname TAB Inhalt
    ''' Speichern mit einer pro Zeile
    ''' </summary>
    <Serializable>
    <DebuggerDisplay("{ToString}")>
    Public Class Language
        Implements ILanguage

        ''' <summary>
        ''' Each entry is written to a temporary file as name, TAB, value on its own line. Only when
        ''' the whole write completes is the old file deleted and replaced by a copy, so a failed
        ''' write leaves the previous file untouched while the exception still reaches the caller.
        ''' </summary>
        Public Sub Save(fullFilename As String) Implements ILanguage.Save
            Dim tempfile As String
            Dim result As Boolean = False

            If String.IsNullOrEmpty(fullFilename) Then
                Throw New ExNullParamException("fullFilename")
            End If

            _IsSaving = True
            ' For "de.lng" the data first goes to "de.lng.temp".
            tempfile = fullFilename & ".temp"
            result = False

            Try
                Using sw As New StreamWriter(tempfile)
                    Dim value As String
                    Dim data As String
                    For Each name As String In Me._NameValueCollectionEx.Keys
                        value = Me._NameValueCollectionEx.Get(name)
                        data = String.Format("{0}{1}{2}", name, Chr(9), value)
                        sw.WriteLine(data)
                    Next
                    result = True
                End Using
            Finally
                If result Then
                    File.Delete(fullFilename)
                    File.Copy(tempfile, fullFilename)
                End If
                ' Runs whether or not the write succeeded, so no temporary file stays behind and
                ' the saving flag is cleared even on error.
                If File.Exists(tempfile) Then File.Delete(tempfile)
                _IsSaving = False
            End Try
        End Sub

        Private _IsSaving As Boolean
        Public ReadOnly Property IsSaving As Boolean Implements ILanguage.IsSaving
            Get
                Return _IsSaving
            End Get
        End Property

        ''' <summary>
        ''' Loading, Get, Set, Save and the Collection property all read or change this one field.
        ''' </summary>
        Private _NameValueCollectionEx As New NameValueCollectionEx
        Public Sub New()
        End Sub
        Public Sub New(fullFilename As String)
            Load(fullFilename)
        End Sub
        ''' <summary>
        ''' The files are merged into one set; Loadcore decides which entry wins when names repeat.
        ''' </summary>
        Public Sub New(fileArray As String())
            Load(fileArray)
        End Sub

        Public Overrides Function ToString() As String
            If String.IsNullOrEmpty(_Name) AndAlso String.IsNullOrEmpty(_Culture) Then
                Return "<Empty language>"
            Else
                Return String.Format("{0} ({1})", _Name, _Culture)
            End If
        End Function

        ''' <summary>
        ''' Lets a language be used where a string is expected, and gives its Name rather than the
        ''' ToString text.
        ''' </summary>
        Public Shared Widening Operator CType(obj As Language) As String
            Return obj.Name
        End Operator

        Public Sub Load(fullFilename As String) Implements ILanguage.Load
            Load(New String() {fullFilename})
        End Sub
        Public Sub Load(fileArray As String()) Implements ILanguage.Load
            Loadcore(fileArray)
        End Sub
        ''' <summary>
        ''' Resets the collection, name and culture before reading, so a reload never mixes with old
        ''' entries. Files are read in array order. A missing, empty or unreadable file is reported
        ''' in a message box and skipped, and the rest still load. The derived values are set in the
        ''' Finally block, so they reflect whatever was merged even if a later step failed.
        ''' </summary>
        Private Sub Loadcore(fileArray As String())

#Region " Initial Checkings "

            If fileArray Is Nothing Then Throw New ExNullParamException("fileArray")

#End Region

            _NameValueCollectionEx.Clear()
            _Name = Nothing
            _Culture = Nothing
            _CultureInfo = Nothing
            _IsLoading = True

            Dim basepath As String = Nothing
            Try
                Me._FileArray = fileArray
                For Each reference As String In fileArray
                    ' The file name is stored only when exactly one file is given; with several
                    ' files it keeps whatever value it had.
                    Select Case fileArray.Length
                        Case 1
                            _FullFilename = reference
                        Case Else
                    End Select
                    Try
                        If Not File.Exists(reference) Then Throw New System.IO.FileNotFoundException

                        ' FileLen gives the byte count, so a zero-length file is refused here and
                        ' reported like a missing one.
                        If Not FileLen(reference) > 0 Then Throw New ExFileEmptyException

                        ' Feldname(0), Inhalt(1)
                        Dim Name As String = Nothing
                        Dim Value As String = Nothing
                        Dim line As String
                        Dim splt() As String

                        ' Einlesen der Startdatei
                        Using reader As New StreamReader(reference)
                            Do Until reader.EndOfStream
                                line = reader.ReadLine
                                If Not String.IsNullOrEmpty(line) Then
                                    ' Feldname TAB Inhalt
                                    splt = line.Split(Chr(9))
                                    If splt IsNot Nothing Then
                                        ' A line "Title<TAB>Main" gives the name "Title" and the
                                        ' value "Main". A line "Title" with no TAB gives a single
                                        ' space as its value, so Get later returns that space
                                        ' instead of its default. A line with more than two fields
                                        ' matches no case, keeps Name and Value from the previous
                                        ' line, and so adds nothing new.
                                        Select Case splt.Length
                                            Case 0
                                                Name = String.Empty
                                                Value = String.Empty
                                            Case 1
                                                Name = splt(splt.Length - 1)
                                                Value = Space(1)
                                            Case 2
                                                Name = splt(splt.Length - 2)
                                                Value = splt(splt.Length - 1)
                                        End Select
                                        If Not String.IsNullOrEmpty(Name) Then
                                            ' The first occurrence of a name wins, both within a
                                            ' file and across files, so earlier files in the array
                                            ' take precedence over later ones.
                                            If Not _NameValueCollectionEx.Contains(Name) Then
                                                _NameValueCollectionEx.Add(Name, Value)
                                            End If
                                        End If
                                    End If
                                End If
                            Loop
                            ' langbasepath aufbauen
                            If Not My.Computer.FileSystem.FileExists(basepath) Then
                                ' basepath starts as Nothing and afterwards holds a directory,
                                ' which FileExists does not count as a file. It is therefore
                                ' replaced after every file read through and ends as the directory
                                ' of the last file that loaded.
                                basepath = Path.GetDirectoryName(reference)
                            End If
                        End Using

                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, Nothing)

                    End Try

                Next

            Finally

                _IsLoading = False

                ' With an empty collection, Name and culture stay Nothing, so ToString reports an
                ' empty language.
                Select Case _NameValueCollectionEx.Count
                    Case 0
                    Case Else

                        _Name = [Get](Translate.LanguageName, "")

                        _Culture = [Get](Translate.LanguageCulture, "")
                        ' A blank or whitespace-only culture leaves CultureInfo as Nothing; any
                        ' other text is passed to the CultureInfo constructor as a culture name.
                        If String.IsNullOrEmpty(Trim(_Culture)) Then
                        Else
                            _CultureInfo = New CultureInfo(_Culture)
                        End If

                End Select

                ' The image file name is resolved against basepath. The bitmap is loaded only if
                ' that file exists, as a copy, so the file is not kept locked; else there is none.
                Dim imgpath As String = DirectoryEx.CcDir(basepath) & [Get](Translate.LanguageImage, "")
                _Image = Nothing
                If My.Computer.FileSystem.FileExists(imgpath) Then
                    Using src As New Bitmap(imgpath)
                        _Image = New Bitmap(src)
                    End Using
                End If

            End Try

        End Sub

        ''' <summary>
        ''' The key is the enum member's name, so Translate.LanguageName looks up the entry named
        ''' "LanguageName".
        ''' </summary>
        Public Function [Get](name As [Enum], defaultValue As String) As String Implements ILanguage.[Get]
            Return [Get](name.ToString, defaultValue)
        End Function
        Public Function [Get](name As String, defaultValue As String) As String Implements ILanguage.[Get]
            Dim value As String = _NameValueCollectionEx.Get(name)
            ' A missing key and an empty stored value both give the default; a value of a single
            ' space counts as present.
            If String.IsNullOrEmpty(value) Then value = defaultValue
            Return value
        End Function
        ''' <summary>
        ''' The key is the number's decimal text, so Set(3, "x") stores under "3", not under the
        ''' name of an enum member with that value.
        ''' </summary>
        Public Sub [Set](name As Integer, value As String) Implements ILanguage.Set
            [Set](name.ToString, value)
        End Sub
        ''' <summary>
        ''' Changes only the collection in memory; nothing reaches a file until Save.
        ''' </summary>
        Public Sub [Set](name As String, value As String) Implements ILanguage.Set
            _NameValueCollectionEx.Set(name, value)
        End Sub

        Public ReadOnly Property Collection As NameValueCollectionEx Implements INTERFACEs.ILanguage.Collection
            <DebuggerNonUserCode()>
            Get
                Return _NameValueCollectionEx
            End Get
        End Property

        ''' <summary>
        ''' Loadcore fills these read-only auto-properties through their implicit backing fields,
        ''' such as _Name and _CultureInfo.
        ''' </summary>
        Public ReadOnly Property IsLoading As Boolean Implements INTERFACEs.ILanguage.IsLoading
        Public ReadOnly Property Name As String Implements INTERFACEs.ILanguage.Name
        Public ReadOnly Property Image As Bitmap Implements INTERFACEs.ILanguage.Image
        Private _Culture As String
        Public ReadOnly Property CultureInfo As CultureInfo Implements INTERFACEs.ILanguage.CultureInfo
        Private _FullFilename As String
        Public ReadOnly Property FileArray As String() Implements INTERFACEs.ILanguage.FileArray

    End Class

End Namespace
