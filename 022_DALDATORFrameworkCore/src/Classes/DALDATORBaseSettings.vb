' Keeps a name/value settings cache for one framework object, reads it from and writes it to an
' XML file of Header elements holding Name and Value, and hands the same cache instance to every
' child object. SetCache is the hub: a collection means settings were loaded and raises
' SettingsLoaded, while Nothing means a save is starting and raises SettingsSaving, in both cases
' after the children are visited. Each object declares its keys from an enum, and keys collected
' across the object and its grandchildren must not repeat. Get falls back to a default when the
' stored value is missing or empty.
#Region "Imports"

Imports DALDATOR.Framework.Core.Classes.Basics
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.Exceptions
Imports DALDATOR.Framework.Core.Tools
Imports System.ComponentModel
Imports System.IO

#End Region 'Imports

Namespace Classes

    <TypeConverter(GetType(ExpandableObjectConverter))>
    <DebuggerDisplay("{ToString}")>
    Public Class DALDATORBaseSettings
        Implements INTERFACEs.IBaseSettings

#Region "Private Fields"

        ''' <summary>
        ''' This is the object these settings belong to; its ClassChilds and DerivedClass drive
        ''' propagation and events.
        ''' </summary>
        Private _vBaseClass As INTERFACEs.IBaseClass
        ''' <summary>
        ''' Holds the live cache. SetCache replaces it when given a collection and keeps it when
        ''' given Nothing, and it may be shared with child objects.
        ''' </summary>
        Private _vNameValueCollectionEx As NameValueCollectionEx
        ''' <summary>
        ''' Only SaveToFile sets this, so Filename reports the last save target and stays Nothing
        ''' until a save.
        ''' </summary>
        Private _vFilename As String
        Private _vSupportedKeys() As String
        Private _vOldSettingsLoader As Boolean

#End Region 'Private Fields

#Region "Constructors"

        '''<summary>
        ''' Constructor
        ''' </summary>
        Sub New(ByVal vBaseClass As INTERFACEs.IBaseClass)
            _vBaseClass = vBaseClass
            _vNameValueCollectionEx = New NameValueCollectionEx
            ' Starts as an empty array rather than Nothing, so SupportedKeys and CollectedKeys can
            ' be read before SetSupportedKeys.
            ReDim Preserve _vSupportedKeys(-1)
        End Sub

#End Region 'Constructors

#Region "Methods"

#Region "Settings Saving/Loading"

        '''<summary>
        ''' Lädt die Settings aus der Datei "vFilename".Config
        ''' </summary>
        ''' <param name="vFilename">Existierendes File oder vFilename=.config</param>
        ''' <exception cref="FileLoadException" />
        Public Overridable Sub LoadFromFile(ByVal vFilename As String) Implements INTERFACEs.IBaseSettings.LoadFromFile
            Dim sCache As NameValueCollectionEx = New NameValueCollectionEx

            '' -empty file-
            If File.Exists(vFilename) = True AndAlso FileLen(vFilename) > 0 Then
                Try
                    Using sReader As Xml.XmlReader = Xml.XmlReader.Create(vFilename)
                        Dim sName As String = Nothing
                        Dim sValue As String = Nothing

                        While sReader.Read

                            If sReader.IsStartElement = True Then

                                ' Name and Value are taken from the text node right after their
                                ' start element, whatever element encloses them. A pair is stored
                                ' once both are non-empty, in either order.
                                If sReader.Name = "Name" Then
                                    If sReader.Read Then
                                        sName = sReader.Value
                                    End If
                                ElseIf sReader.Name = "Value" Then
                                    If sReader.Read Then
                                        sValue = sReader.Value
                                    End If
                                End If

                                ' An empty Value element yields an empty string, so that pair is
                                ' skipped and the held name waits until the next Name replaces it.
                                ' When a name repeats in any case, Add keeps the first value.
                                If String.IsNullOrEmpty(sName) = False AndAlso _
                                   String.IsNullOrEmpty(sValue) = False Then
                                    sCache.Add(sName, sValue)
                                    sName = Nothing
                                    sValue = Nothing
                                End If
                            End If
                        End While
                    End Using
                Catch ex As Exception
                    ' A read error drops the partly filled cache. Since SetCache is never reached,
                    ' the current cache and the children stay untouched.
                    sCache.Dispose()

                    Throw New FileLoadException("Error loading settings.", ex)
                End Try
            End If

            ' SetCache replaces the reference, gives the same instance to every child and raises
            ' SettingsLoaded. The old collection stays as it is for any others that hold it.
            SetCache(sCache)
        End Sub

        ''' <summary>
        ''' Reruns propagation and SettingsLoaded with the current cache, without reading any file.
        ''' </summary>
        Public Overridable Sub PerformSettingsLoaded() Implements INTERFACEs.IBaseSettings.PerformSettingsLoaded
            SetCache([NameValueCollection])
        End Sub

        '''<summary>
        ''' Speichert die Settings als XML DataFormat im .config File ab
        ''' </summary>
        ''' <param name="vFilename">Existierendes File oder vFilename-pattern=.config</param>
        ''' <exception cref="DirectoryNotFoundException" />
        ''' <exception cref="ArgumentNullException" />
        ''' <exception cref="ArgumentException" />
        ''' <exception cref="SecurityException" />
        ''' <exception cref="UnauthorizedAccessException" />
        Public Overridable Sub SaveToFile(ByVal vFilename As String) Implements INTERFACEs.IBaseSettings.SaveToFile
            ' The check runs before anything changes, so a path that makes it throw leaves
            ' Filename and the cache as they were.
            CheckFile(vFilename, FileAccess.Write)
            _vFilename = vFilename
            ' SettingsSaving is raised before writing, so handlers can still Set values that
            ' should reach the file.
            PerformSettingsSaving()
            Dim sOpt As New Xml.XmlWriterSettings With {.Indent = True}

            Using sWriter As Xml.XmlWriter = Xml.XmlWriter.Create(vFilename, sOpt)
                sWriter.WriteStartDocument()
                sWriter.WriteStartElement("Settings")

                With Cache
                    ' Each key becomes one Header element, written in the collection's key order.
                    For Each sKey As String In .Keys
                        sWriter.WriteStartElement("Header")
                        sWriter.WriteElementString("Name", sKey)
                        sWriter.WriteElementString("Value", .Get(sKey))
                        sWriter.WriteEndElement()
                    Next sKey
                End With
                sWriter.WriteEndElement()
                sWriter.WriteEndDocument()
            End Using
        End Sub

        Public Overridable Sub PerformSettingsSaving() Implements INTERFACEs.IBaseSettings.PerformSettingsSaving
            ' Nothing keeps the current cache in place and selects the saving branch in
            ' SetNameValueCollection.
            SetCache(Nothing)
        End Sub

#End Region 'Settings Saving/Loading

#Region "SetCache(value)"

        '''<summary>
        ''' Fügt sich selbst als "Instance" bei den initialen Childs hinzu
        ''' </summary>
        Public Overridable Sub SetCache(ByVal value As NameValueCollectionEx) Implements INTERFACEs.IBaseSettings.SetCache
            SetNameValueCollection(value)
        End Sub

        Private Sub SetNameValueCollection(ByVal value As NameValueCollectionEx) Implements INTERFACEs.IBaseSettings.SetNameValueCollection
            ' Nothing leaves the reference unchanged, so a save does not replace the cache.
            If value IsNot Nothing Then
                _vNameValueCollectionEx = value
            End If

            ' Each child's own SetCache runs first. The whole tree ends up holding this one
            ' instance, and descendants raise their events before this object does.
            For Each child As Object In _vBaseClass.ClassChilds
                Dim bc As INTERFACEs.IBaseClass = GetBaseClass(child)
                If bc IsNot Nothing Then
                    bc.BaseSettings.SetCache(value)
                End If
            Next child

            Dim bce As INTERFACEs.IBaseClassEx = GetBaseClassEx(_vBaseClass.DerivedClass)
            If bce IsNot Nothing Then
                ' The same value decides which event fires: a collection raises SettingsLoaded and
                ' Nothing raises SettingsSaving. The BaseClassEx handler is also called when
                ' IsImplementedEx is set.
                If value IsNot Nothing Then
                    WriteLine(bce.BaseClass, $"__ESettingsLoaded(,{ToString()})")
                    bce.OnSettingsLoaded(New EventArgs.SettingsEventArgs(Me))
                    If bce.BaseClass.IsImplementedEx = True Then
                        bce.BaseClassEx.OnSettingsLoaded(New EventArgs.SettingsEventArgs(Me))
                    End If
                Else
                    WriteLine(bce.BaseClass, $"__ESettingsSaving(,{ToString()})")
                    bce.OnSettingsSaving(New EventArgs.SettingsEventArgs(Me))
                    If bce.BaseClass.IsImplementedEx = True Then
                        bce.BaseClassEx.OnSettingsSaving(New EventArgs.SettingsEventArgs(Me))
                    End If
                End If
            End If
        End Sub

        Private Sub WriteLine(ByVal vBaseClass As DALDATORBaseClass, ByVal vText As String)
            ' Tracing is skipped unless the Enabled_BaseSettings switch on Debug is on.
            If Debug.Enabled_BaseSettings = False Then Return
            vBaseClass.WriteLine(vText)
        End Sub

#End Region 'SetCache(value)

#Region "SupportedKeys"

        '''<summary>
        ''' Eigene Supported Keys hinzufügen.
        ''' </summary>
        ''' <param name="vEnumType"></param>
        ''' <exception cref="ExSettingsKeyInUse" />
        Public Overridable Sub SetSupportedKeys(ByVal vEnumType As Type) Implements INTERFACEs.IBaseSettings.SetSupportedKeys
            ' Checks each enum name against this object's current keys and all grandchildren's
            ' keys, so calling twice with the same enum throws on its first name. The new set
            ' replaces the old one only after every name has passed. For example, with own keys
            ' {A}, a grandchild's keys {B} and enum {B, C}, B throws and SupportedKeys stays {A}.
            Dim sAllKeys As New List(Of String)
            sAllKeys.AddRange(CollectedKeys)
            Dim sNew As New List(Of String)

            For Each sName As String In [Enum].GetNames(vEnumType)
                CheckIfKeyInUse(sAllKeys, sName, _vBaseClass)
                sNew.Add(sName)
            Next sName

            _vSupportedKeys = sNew.ToArray
        End Sub

        Private Sub CheckIfKeyInUse(ByVal vList As List(Of String), ByVal vKey As String, ByVal vSettingsBaseClass As INTERFACEs.IBaseClass)
            ' The exception names the object whose key list is being checked: this object in
            ' SetSupportedKeys, or the grandchild in CollectedKeys.
            If vList.Contains(vKey) = True Then
                Throw New ExSettingsKeyInUse(vKey, vSettingsBaseClass)
            End If
        End Sub

#End Region 'SupportedKeys

#Region "Get/Set"

        ''' <summary>
        ''' The enum member's name becomes the key. A non-null value is stored by its ToString, and
        ''' Nothing is stored as Nothing.
        ''' </summary>
        Public Overridable Sub [Set](ByVal vName As [Enum], ByVal value As Object) Implements INTERFACEs.IBaseSettings.Set
            If value Is Nothing Then
                [Set](vName.ToString, Nothing)
            Else
                [Set](vName.ToString, value.ToString)
            End If
        End Sub

        Public Overridable Sub [Set](ByVal vName As String, ByVal value As String) Implements INTERFACEs.IBaseSettings.Set
            ' NameValueCollectionEx.Set adds a new name, or replaces the value of an existing name
            ' matched without regard to case.
            [NameValueCollection].Set(vName, value)
        End Sub

        Public Overridable Function [Get](ByVal vName As [Enum], ByVal vDefaultValue As Object) As String Implements INTERFACEs.IBaseSettings.Get
            If vDefaultValue Is Nothing Then
                Return [Get](vName.ToString, Nothing)
            Else
                Return [Get](vName.ToString, vDefaultValue.ToString)
            End If
        End Function

        Public Overridable Function [Get](ByVal vName As String, ByVal vDefaultValue As String) As String Implements INTERFACEs.IBaseSettings.Get
            Dim sValue As String = _vNameValueCollectionEx.Get(vName)
            ' Missing and empty stored values both return the default, so a setting saved as an
            ' empty string reads back as the default.
            If String.IsNullOrEmpty(sValue) = True Then
                Return vDefaultValue
            End If
            Return sValue
        End Function

#End Region 'Get/Set

#Region "IDispose"

        Friend Sub Dispose()
            ' Clears the collection rather than dropping it. After SetCache the children hold the
            ' same instance, so they lose their entries too.
            _vNameValueCollectionEx.Clear()
        End Sub

#End Region 'IDispose

#Region "ToString"

        Public Overrides Function ToString() As String
            ' IIf returns Object, so the count is joined as text; for example, three entries give
            ' "DALDATORBaseSettings; 3".
            Return "DALDATORBaseSettings; " & IIf(IsEmpty, "Empty", [NameValueCollection].Count)
        End Function

#End Region 'ToString

#End Region 'Methods

#Region "Properties"

        Public Overridable ReadOnly Property Filename As String Implements INTERFACEs.IBaseSettings.Filename
            Get
                Return _vFilename
            End Get
        End Property

        '''<summary>
        ''' Gets the Settings Cache of this settings
        ''' </summary>
        Public Overridable ReadOnly Property Cache As NameValueCollectionEx Implements INTERFACEs.IBaseSettings.Cache
            Get
                ' Returns the live collection, so changes made through Cache are seen by Get and
                ' by every object sharing it.
                Return [NameValueCollection]
            End Get
        End Property

        Private ReadOnly Property [NameValueCollection] As NameValueCollectionEx Implements INTERFACEs.IBaseSettings.NameValueCollection
            Get
                Return _vNameValueCollectionEx
            End Get
        End Property

        Public Overridable ReadOnly Property IsEmpty As Boolean Implements INTERFACEs.IBaseSettings.IsEmpty
            Get
                Return _vNameValueCollectionEx.Count = 0
            End Get
        End Property

        Public Overridable ReadOnly Property [SupportedKeys] As String() Implements INTERFACEs.IBaseSettings.SupportedKeys
            Get
                Return _vSupportedKeys
            End Get
        End Property

        Public Overridable ReadOnly Property CollectedKeys() As String() Implements INTERFACEs.IBaseSettings.CollectedKeys
            Get
                ' Starts from this object's own keys and adds each grandchild's keys, throwing
                ' ExSettingsKeyInUse on the first name already in the list. Children that
                ' GetBaseClass does not resolve are skipped.
                Dim sList As New List(Of String)
                sList.AddRange(SupportedKeys)

                For Each pChild As Object In _vBaseClass.ClassChilds.GrandChilds
                    Dim p As INTERFACEs.IBaseClass = GetBaseClass(pChild)

                    If p IsNot Nothing Then
                        For Each vKey As String In p.BaseSettings.SupportedKeys
                            CheckIfKeyInUse(sList, vKey, p)
                            sList.Add(vKey)
                        Next vKey
                        p = Nothing
                    End If
                Next pChild

                Return sList.ToArray
            End Get
        End Property

#End Region 'Properties

    End Class

End Namespace 'Classes
