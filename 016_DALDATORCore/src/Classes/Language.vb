' Holds one translation table built from tab-separated text files, with one key and one value per
' line. Load clears everything, reads every file in order and keeps the first value seen for each
' key. It then derives the language name, culture, CultureInfo and image from special keys. Get
' and Set read and change the same table. Save writes it back in the same tab format through a
' temporary file. LanguageCollection looks languages up by name, ignoring case.
Imports System
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Globalization
Imports System.IO

Namespace Classes

<Serializable(), Diagnostics.DebuggerDisplay("{ToString}")> _
Public Class Language
    Implements INTERFACEs.ILanguage

#Region "Fields"
    ''' <summary>
    ''' The one store shared by Load, Get, Set, Save and the Collection property.
    ''' </summary>
    Private _NameValueCollectionEx As New NameValueCollectionEx

#End Region

#Region "New"
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Loading happens inside the constructor, so per-file problems already show message boxes
    ''' while the object is being built.
    ''' </summary>
    Public Sub New(ByVal fullFilename As String)
        Load(fullFilename)
    End Sub
    Public Sub New(ByVal fileArray() As String)
        Load(fileArray)
    End Sub
#End Region

#Region "ToString"
    Public Overrides Function ToString() As String
        If String.IsNullOrEmpty(_Name) AndAlso String.IsNullOrEmpty(_Culture) Then
            Return "<Empty language>"
        Else
            Return String.Format("{0} ({1})", _Name, _Culture)
        End If
    End Function
#End Region
#Region "Operators"

    ''' <summary>
    ''' Yields Name, which is Nothing until a file with a LanguageName key has been loaded.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As Language) As String
        Return obj.Name
    End Operator

#End Region
#Region "Load"


    Public Sub Load(ByVal fullFilename As String) Implements INTERFACEs.ILanguageReader.Load
        Load(New String() {fullFilename})
    End Sub
    Public Sub Load(ByVal fileArray As String()) Implements INTERFACEs.ILanguageReader.Load
        Loadcore(fileArray)
    End Sub
    ''' <summary>
    ''' Name, culture and the table are reset before reading, so a reload never mixes old entries
    ''' with new ones. _FullFilename is set only when exactly one file is given; otherwise it keeps
    ''' its earlier value.
    ''' </summary>
    Private Sub Loadcore(ByVal fileArray As String())
        If fileArray Is Nothing Then
            Throw New ExNullParamException("fileArray")
        End If
        _NameValueCollectionEx.Clear()
        _Name = Nothing
        _Culture = Nothing
        _CultureInfo = Nothing
        _IsLoading = True

        Dim fii As String = Nothing
        Try
            Me._FileArray = fileArray
            For Each s As String In fileArray
                Select Case fileArray.Length
                    Case 1
                        Me._FullFilename = s
                End Select
                ' A missing or empty file throws here, is caught below and shown as a message, and
                ' the loop moves on to the next file.
                Try
                    If Not IO.File.Exists(s) Then Throw New IO.FileNotFoundException
                    If FileLen(s) = 0 Then Throw New ExFileEmptyException

                    Dim CodeKey As String = Nothing
                    Dim CodeFunction As String = Nothing
                    Using SR As New IO.StreamReader(s)
                        While Not SR.EndOfStream
                            Dim line As String = SR.ReadLine()
                            If String.IsNullOrEmpty(line) Then
                                'Nothing
                            Else
                                ' "Hello<tab>Hallo" gives key Hello and value Hallo. A line with
                                ' no tab becomes a key whose value is a single space. Lines with
                                ' three or more fields match no Case, so they reuse the previous
                                ' line's key and are then skipped as duplicates.
                                Dim strArray() As String = line.Split(CChar(vbTab))
                                If strArray Is Nothing Then
                                    'Nothing
                                Else
                                    Select Case strArray.Length
                                        Case 0
                                            CodeKey = String.Empty
                                            CodeFunction = String.Empty
                                        Case 1
                                            CodeKey = strArray(strArray.Length - 1)
                                            CodeFunction = Space(1)
                                        Case 2
                                            CodeKey = strArray(strArray.Length - 2)
                                            CodeFunction = strArray(strArray.Length - 1)
                                    End Select
                                    If String.IsNullOrEmpty(CodeKey) Then
                                        'Nothing
                                    Else
                                        ' Earlier entries win across all files: if file A maps
                                        ' Hello to Hallo and file B maps it to Salut, Hallo is
                                        ' kept.
                                        If _NameValueCollectionEx.Contains(CodeKey) Then
                                            'Nothing
                                        Else
                                            _NameValueCollectionEx.Add(CodeKey, CodeFunction)
                                        End If
                                    End If
                                End If
                            End If
                        End While
                        ' fii starts as Nothing and then holds a directory, which FileExists does
                        ' not report as a file. It is therefore reset on each file that reads
                        ' through, ending as the folder of the last such file.
                        If Not My.Computer.FileSystem.FileExists(fii) Then
                            fii = IO.Path.GetDirectoryName(s)
                        End If
                    End Using
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation)
                End Try
            Next
        Finally
            ' The derived values are read with the enum overload of Get, so the file keys must be
            ' spelled exactly like the members LanguageName, LanguageCulture and LanguageImage.
            _IsLoading = False
            If _NameValueCollectionEx.Count = 0 Then
                ' Do nothing
            Else
                _Name = [Get](Core.Enums.Translate.LanguageName, "")
                _Culture = [Get](Core.Enums.Translate.LanguageCulture, "")
                ' A blank culture leaves CultureInfo as Nothing. A name that .NET does not
                ' recognise makes the CultureInfo constructor throw out of Load.
                If String.IsNullOrEmpty(Trim(_Culture)) Then
                    ' Do nothing
                Else
                    _CultureInfo = New CultureInfo(_Culture)
                End If
            End If

            ' The image path is built from fii plus the LanguageImage value. Copying into a new
            ' Bitmap and disposing the source releases the file that GDI+ would otherwise keep
            ' locked.
            Dim bmp As String = DirectoryEx.CcDir(fii) & [Get](Core.Enums.Translate.LanguageImage, "")
            _Image = Nothing
            If My.Computer.FileSystem.FileExists(bmp) Then
                Using src As New Bitmap(bmp)
                    _Image = New Bitmap(src)
                End Using
            End If
        End Try
    End Sub

#End Region
#Region "Get"
    ''' <summary>
    ''' Is used to get the meantime value
    ''' </summary>
    ''' <param name="name"></param>
    ''' <param name="defaultValue">Will be uesed, if there is no existing value in the dictionary.</param>
    ''' <returns>The existing value in the dictionary, otherwise the defaultValue</returns>
    Public Function [Get](ByVal name As System.Enum, ByVal defaultValue As String) As String Implements INTERFACEs.ILanguageGet.Get
        ' The enum member name becomes the key, e.g. Translate.LanguageName looks up
        ' "LanguageName".
        Return [Get](name.ToString, defaultValue)
    End Function

    ''' <summary>
    ''' Is used to get the meantime value
    ''' </summary>
    ''' <param name="name"></param>
    ''' <param name="defaultValue">Will be uesed, if there is no existing value in the dictionary.</param>
    ''' <returns>The existing value in the dictionary, otherwise the defaultValue</returns>
    Public Function [Get](ByVal name As String, ByVal defaultValue As String) As String Implements INTERFACEs.ILanguageGet.Get
        Dim value As String = _NameValueCollectionEx.Get(name)
        ' Missing and empty values both fall back to defaultValue. The single space stored for
        ' key-only lines counts as a value and is returned.
        If String.IsNullOrEmpty(value) Then value = defaultValue
        Return value
    End Function
#End Region

#Region "Properties"

    Public ReadOnly Property Collection() As NameValueCollectionEx Implements INTERFACEs.ILanguageReader.Collection
        Get
            Return _NameValueCollectionEx
        End Get
    End Property
    Public ReadOnly Property IsLoading() As Boolean Implements INTERFACEs.ILanguageReader.IsLoading
        Get
            Return _IsLoading
        End Get
    End Property
#Region "Name"
    Public ReadOnly Property Name() As String Implements INTERFACEs.ILanguageReader.Name
        Get
            Return _Name
        End Get
    End Property
    Private _Name As String
#End Region
    Public ReadOnly Property Image() As Bitmap Implements INTERFACEs.ILanguageReader.Image
        Get
            Image = _Image
        End Get
    End Property
#Region "Culture"
    Private _Image As Bitmap
    Private _Culture As String
    Private _CultureInfo As CultureInfo
    Private _FullFilename As String
    Private _FileArray() As String
    Private _IsLoading As Boolean
    Private _IsSaving As Boolean

    Public ReadOnly Property CultureInfo() As CultureInfo Implements INTERFACEs.ILanguageReader.CultureInfo
        Get
            CultureInfo = _CultureInfo
        End Get
    End Property

    Public ReadOnly Property FileArray() As String() Implements INTERFACEs.ILanguage.FileArray
        Get
            Return _FileArray
        End Get
    End Property
#End Region
#End Region

#Region "Save"
    ''' <summary>
    ''' The table is first written to a sibling file, e.g. "de.lng" to "de.lng.temp". The target is
    ''' replaced only after the writer has closed without error, and the temporary file is removed
    ''' in every case.
    ''' </summary>
    Public Sub Save(ByVal fullFilename As String) Implements INTERFACEs.ILanguageWriter.Save
        If String.IsNullOrEmpty(fullFilename) Then Throw New ExNullParamException("fullFilename")

        _IsSaving = True

        Dim s As String = fullFilename & ".temp"
        Dim bCopy As Boolean = False

        Try
            Using SW As New StreamWriter(s)
                Dim x As String
                For Each Key As String In _NameValueCollectionEx.Keys
                    Dim Value As String = _NameValueCollectionEx.Get(Key)
                    ' The argument order puts the tab between key and value, matching the split in
                    ' Loadcore so that saved files load back unchanged.
                    x = String.Format("{0}{2}{1}", Key, Value, vbTab)
                    SW.WriteLine(x)
                Next
                bCopy = True
            End Using
        Finally
            If bCopy Then
                ' wenn es fehler beim schreiben gibt, dann wird die alte datei nicht gelöscht !
                IO.File.Delete(fullFilename)
                IO.File.Copy(s, fullFilename)
            End If

            If IO.File.Exists(s) Then
                IO.File.Delete(s)
            End If

            _IsSaving = False
        End Try
    End Sub
#End Region

#Region "Set"
    ''' <summary>
    ''' Is used to set the meantime value
    ''' </summary>
    ''' <param name="name"></param>
    ''' <param name="value"></param>
    Public Sub [Set](ByVal name As Integer, ByVal value As String) Implements INTERFACEs.ILanguageSet.[Set]
        ' The integer becomes its decimal text, e.g. 5 sets key "5". This differs from the enum
        ' overload of Get, which uses member names.
        [Set](name.ToString, value)
    End Sub

    ''' <summary>
    ''' Is used to set the meantime value
    ''' </summary>
    ''' <param name="name"></param>
    ''' <param name="value"></param>
    Public Sub [Set](ByVal name As String, ByVal value As String) Implements INTERFACEs.ILanguageSet.[Set]
        _NameValueCollectionEx.Set(name, value)
    End Sub
#End Region
    Public ReadOnly Property IsSaving() As Boolean Implements INTERFACEs.ILanguageWriter.IsSaving
        Get
            Return _IsSaving
        End Get
    End Property
End Class

<Serializable(), Diagnostics.DebuggerNonUserCode()> _
Public Class LanguageCollection
    Inherits System.Collections.Generic.List(Of INTERFACEs.ILanguage)
#Region "New"
    Public Sub New()

    End Sub

#End Region
#Region "ToString"
    Public Overrides Function ToString() As String
        Return String.Format("Count={0}", Count)
    End Function
#End Region
#Region "Methods"
    ''' <summary>
    ''' The comparison uses ToLower, and a null name on either side is treated as empty.
    ''' Find(Nothing) therefore returns the first language whose Name is null or empty. The result
    ''' is Nothing when nothing matches.
    ''' </summary>
    Public Function Find(ByVal name As String) As INTERFACEs.ILanguage
        If name Is Nothing Then name = String.Empty
        For Each l As INTERFACEs.ILanguage In Me
            Dim n As String = l.Name
            If n Is Nothing Then n = String.Empty
            If name.ToLower = n.ToLower Then Return l
        Next
        Return Nothing
    End Function
#End Region
End Class

End Namespace
