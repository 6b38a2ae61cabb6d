' Manages a set of loaded languages, tracks which one is selected, and publishes changes through
' two events. Languages come from existing objects or from disk through Load, which either treats
' each path as one language file or scans folders and groups same-named files into one language.
' SelectLanguage and its dialog and thread-culture variants all funnel into the one-argument
' overload, which raises _SelectedLanguageChanged. The class handles that event itself and
' switches the current thread's UI and formatting culture. Dispose and Close dispose IDisposable
' languages and empty the collection.
Option Explicit On
Option Strict On
Option Infer Off

Imports System.IO
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.EventArgs

Namespace Classes
    <Serializable()>
    <System.Diagnostics.DebuggerDisplay("{ToString}")>
    Public Class LanguageManager
        Implements ILanguageManager

        ''' <summary>
        ''' Created by every constructor and set to Nothing only by Dispose, which is why Count
        ''' checks for Nothing.
        ''' </summary>
        Private _LanguageCollection As LanguageCollection
        ''' <summary>
        ''' Compared by reference in SelectLanguage, so only a different instance counts as a
        ''' change; Nothing is allowed and means no selection.
        ''' </summary>
        Private _SelectedLanguage As ILanguage
        ''' <summary>
        ''' Holds the last array given to Load, kept even when it mixed files and folders and so
        ''' loaded nothing.
        ''' </summary>
        Private _PathArray As String()
        Private _IsDisposed As Boolean

        Public Sub New()
            _LanguageCollection = New LanguageCollection()
        End Sub

        Public Sub New(ByVal languageArray As ILanguage())
            _LanguageCollection = New LanguageCollection()
            For Each itm As ILanguage In languageArray
                Me.Add(itm)
            Next
        End Sub

        Public Sub New(ByVal path As String)
            _LanguageCollection = New LanguageCollection()
            Me.Load(path)
        End Sub

        Public Sub New(ByVal pathArray As String())
            _LanguageCollection = New LanguageCollection()
            Me.Load(pathArray)
        End Sub

        ''' <summary>
        ''' Zero and one both use the singular form, so an empty manager shows "Count=0 Langauge".
        ''' </summary>
        Public Overrides Function ToString() As String
            If (Me.Count > 1) Then
                Return String.Format("Count={0} Langauges", Me.Count)
            Else
                Return String.Format("Count={0} Langauge", Me.Count)
            End If
        End Function

        Public ReadOnly Property IsDisposed As Boolean Implements ILanguageManager.IsDisposed
            <DebuggerNonUserCode()>
            Get
                Return _IsDisposed
            End Get
        End Property

        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            ' The flag is set even when disposing is False, so a second call does nothing.
            If Not Me.IsDisposed Then
                If (disposing) Then
                    ' dispose managed state (managed objects). 
                    For i As Integer = 0 To Me.Count - 1
                        ' Only languages implementing IDisposable are disposed; the rest are just
                        ' dropped with the collection.
                        If TypeOf Me._LanguageCollection.Item(i) Is IDisposable Then CType(Me._LanguageCollection.Item(i), IDisposable).Dispose()
                    Next

                    Me._LanguageCollection.Clear()
                    Me._LanguageCollection = Nothing
                End If
            End If
            Me._IsDisposed = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Me.Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        ''' <summary>
        ''' Change the Thread CultureInfo for the new Language
        ''' </summary>
        Private Sub LanguageManager__SelectedLanguageChanged(sender As Object, e As LanguageChangedEventArgs) Handles Me._SelectedLanguageChanged
            ' A Nothing selection, for example after Close, leaves the thread cultures at their
            ' previous values.
            If (e.Language Is Nothing) Then Return
            If (e.Language.CultureInfo Is Nothing) Then Return

            ' Only the thread raising the event is switched, normally the one that called
            ' SelectLanguage or PerformLanguageChanged.
            Threading.Thread.CurrentThread.CurrentUICulture = e.Language.CultureInfo
            Threading.Thread.CurrentThread.CurrentCulture = e.Language.CultureInfo
        End Sub

#Region "FUNCTIONs"

        Public Sub Load(ByVal path As String) Implements ILanguageManager.Load
            ' Wraps the single path in an array, so both overloads share the validation and
            ' loading below.
            If String.IsNullOrEmpty(path) Then Throw New ExNullParamException("path")
            Dim pathArray As String() = {path}
            Me.Load(pathArray)
        End Sub

        ''' <summary>
        ''' Every path must exist before anything is loaded. A file load needs all paths to be
        ''' files, and a folder load needs all paths to be folders; a mix passes validation but adds
        ''' nothing. An empty array takes the file branch and adds nothing.
        ''' </summary>
        Public Sub Load(ByVal pathArray As String()) Implements ILanguageManager.Load
            If (pathArray Is Nothing) Then Throw New ExNullParamException("pathArray")

            Dim isPath As Boolean = False
            Dim isFolder As Boolean = False

            Dim isFilePath As Boolean = True
            Dim isFolderPath As Boolean = True

            For Each path As String In pathArray
                ' The split is by extension alone, so a folder whose name has a dot, such as
                ' "v1.2", is checked as a file and raises FileNotFoundException.
                isPath = Not String.IsNullOrEmpty(System.IO.Path.GetExtension(path))
                isFolder = Not isPath

                If isPath AndAlso Not File.Exists(path) Then Throw New FileNotFoundException()
                If isFolder AndAlso Not Directory.Exists(path) Then Throw New DirectoryNotFoundException()

                ' Both flags start True and are ANDed per path, so either survives only if every
                ' path agrees; for {"de.txt", "en.txt"} isFilePath stays True.
                isFilePath = isFilePath And File.Exists(path)
                isFolderPath = isFolderPath And Directory.Exists(path)
            Next
            Me._PathArray = pathArray

            If (isFilePath) Then
                For Each path As String In pathArray
                    ' File mode: each path becomes its own Language.
                    Me.Add(New Language(path))
                Next
            ElseIf (isFolderPath) Then
                ' Each inner list collects the paths of one language across all folders; for
                ' folders A and B both holding "language_de.txt", one list gets A\language_de.txt
                ' and B\language_de.txt.
                Dim lstLanguages As New List(Of List(Of String))
                For Each folderPath As String In pathArray
                    Dim filePathArray As String() = Directory.GetFiles(folderPath)
                    For Each filePath As String In filePathArray
                        Dim fileName As String = System.IO.Path.GetFileName(filePath)
                        ' The name filter ignores case, so "Language_EN.TXT" qualifies and
                        ' "readme.txt" does not.
                        If (fileName.ToLower.Contains("language")) AndAlso (fileName.ToLower.EndsWith(".txt")) Then

                            Dim i As Integer = 0
                            Dim idx As Integer = -1
                            For Each lstFiles As List(Of String) In lstLanguages
                                For Each fileFound As String In lstFiles
                                    ' A file joins the first group holding a path with the same
                                    ' file name, and this comparison is case-sensitive.
                                    If (System.IO.Path.GetFileName(fileFound) = fileName) Then
                                        idx = i
                                        Exit For
                                    End If
                                Next
                                If (idx > -1) Then Exit For
                                i += 1
                            Next

                            ' No group has this name yet, so a new group is opened and used.
                            If (idx = -1) Then
                                lstLanguages.Add(New List(Of String)())
                                idx = lstLanguages.Count - 1
                            End If
                            lstLanguages(idx).Add(filePath)

                        End If
                    Next
                Next

                For Each lstPath As List(Of String) In lstLanguages
                    ' Each group becomes one Language built from all of its paths, in folder
                    ' order.
                    Me.Add(New Language(lstPath.ToArray))
                Next
            End If
        End Sub

        Public Sub Close() Implements ILanguageManager.Close
            Try
                ' This Return still runs the Finally block, so an empty manager also clears its
                ' selection.
                If Me.Count = 0 Then Return
                For i As Integer = 0 To Me._LanguageCollection.Count - 1
                    If TypeOf Me._LanguageCollection.Item(i) Is IDisposable Then CType(Me._LanguageCollection.Item(i), IDisposable).Dispose()
                    Me._LanguageCollection.Item(i) = Nothing
                Next
                Me._LanguageCollection.Clear()
            Finally
                ' Clearing the selection raises _SelectedLanguageChanged with Nothing when a
                ' language was selected, so listeners can drop it.
                Me.SelectLanguage(Nothing)
            End Try
        End Sub

        Public Function SelectLanguage() As ILanguage Implements ILanguageManager.SelectLanguage
            Using dlg As New LanguageSelectDialog
                ' The dialog is handed this manager and returns the chosen language, or Nothing
                ' when no language is chosen; in that case the selection is left as it was.
                Dim language As ILanguage = dlg.ShowDialog(Me)
                If (language Is Nothing) Then Return Nothing
                Me.SelectLanguage(language)
                Return language
            End Using
        End Function

        Public Function SelectLanguageByThreadCulture() As ILanguage Implements ILanguageManager.SelectLanguageByThreadCulture
            For Each lang As ILanguage In Me.Languages
                If (lang Is Nothing) Then Continue For
                If (lang.CultureInfo Is Nothing) Then Continue For
                If (lang.CultureInfo.Name Is Nothing) Then Continue For

                ' Names are compared without case, so "de-DE" matches "DE-de"; the first match in
                ' collection order wins.
                If lang.CultureInfo.Name.ToUpper = System.Threading.Thread.CurrentThread.CurrentCulture.Name.ToUpper Then
                    Me.SelectLanguage(lang)
                    Return lang
                End If
            Next
            ' No match leaves the current selection unchanged.
            Return Nothing
        End Function

        Public Sub SelectLanguage(ByVal value As ILanguage) Implements ILanguageManager.SelectLanguage
            ' Re-selecting the same instance raises no event; use PerformLanguageChanged to force
            ' one.
            If (Me._SelectedLanguage Is value) Then Return
            Me._SelectedLanguage = value

            Me.OnSelectedLanguageChanged(New LanguageChangedEventArgs(Me.SelectedLanguage))
        End Sub

        Public Sub AddRange(ByVal languageArray As ILanguage()) Implements ILanguageManager.AddRange
            If (languageArray Is Nothing) Then Throw New ExNullParamException("languageArray")

            For Each langauge As ILanguage In languageArray
                Me.Add(langauge)
            Next
        End Sub

        Public Sub Add(ByVal language As ILanguage) Implements ILanguageManager.Add
            If language Is Nothing Then Throw New ExNullParamException("language")
            ' A language already in the collection is skipped silently and raises no
            ' _LanguageAdded.
            If _LanguageCollection.Contains(language) Then Return
            Me._LanguageCollection.Add(language)
            Me.OnLanguageAdded(New LanguageChangedEventArgs(language))
        End Sub

        ''' <summary>
        ''' Re-raises _SelectedLanguageChanged for the current selection even though it has not
        ''' changed, which reapplies the thread culture and refreshes listeners.
        ''' </summary>
        Public Sub PerformLanguageChanged() Implements ILanguageManager.PerformLanguageChanged
            Me.OnSelectedLanguageChanged(New LanguageChangedEventArgs(Me.SelectedLanguage))
        End Sub

#End Region 'Functions

#Region "EVENTs"
        <DebuggerNonUserCode()>
        Protected Overridable Sub OnSelectedLanguageChanged(ByVal e As LanguageChangedEventArgs)
            RaiseEvent _SelectedLanguageChanged(Me, e)
        End Sub

        Public Event _SelectedLanguageChanged(ByVal sender As Object, ByVal e As LanguageChangedEventArgs) Implements ILanguageManager._SelectedLanguageChanged

        <DebuggerNonUserCode()>
        Protected Overridable Sub OnLanguageAdded(ByVal e As LanguageChangedEventArgs)
            RaiseEvent _LanguageAdded(Me, e)
        End Sub

        Public Event _LanguageAdded(ByVal sender As Object, ByVal e As LanguageChangedEventArgs) Implements ILanguageManager._LanguageAdded
#End Region

#Region "PROPERTYs"

        Public ReadOnly Property PathArray As String() Implements ILanguageManager.PathArray
            <DebuggerNonUserCode()>
            Get
                Return Me._PathArray
            End Get
        End Property

        Public ReadOnly Property SelectedLanguage As ILanguage Implements ILanguageManager.SelectedLanguage
            <DebuggerNonUserCode()>
            Get
                Return Me._SelectedLanguage
            End Get
        End Property

        Public ReadOnly Property Count As Integer Implements ILanguageManager.Count
            <DebuggerNonUserCode()>
            Get
                If (Me._LanguageCollection Is Nothing) Then Return 0
                Return Me._LanguageCollection.Count
            End Get
        End Property

        Public ReadOnly Property Languages() As LanguageCollection Implements ILanguageManager.Languages
            <DebuggerNonUserCode()>
            Get
                Return _LanguageCollection
            End Get
        End Property

        ''' <summary>
        ''' Matches names without case and returns the first hit, or Nothing.
        ''' </summary>
        Public ReadOnly Property Language(ByVal name As String) As ILanguage Implements ILanguageManager.Language
            Get
                For Each lang As ILanguage In Me.Languages
                    If (lang.Name.ToLower = name.ToLower) Then Return lang
                Next
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property Language(ByVal cultureInfo As System.Globalization.CultureInfo) As ILanguage
            Get
                If cultureInfo Is Nothing Then Throw New ExNullParamException("cultureInfo")
                For Each lang As ILanguage In Me.Languages
                    If lang.CultureInfo Is Nothing Then Continue For
                    ' Both the native name and the culture name must match, so a culture with the
                    ' same name but a different native name is not found.
                    If (lang.CultureInfo.NativeName = cultureInfo.NativeName) AndAlso
                       (lang.CultureInfo.Name = cultureInfo.Name) Then
                        Return lang
                    End If
                Next
                Return Nothing
            End Get
        End Property

#End Region 'Properties

    End Class
End Namespace
