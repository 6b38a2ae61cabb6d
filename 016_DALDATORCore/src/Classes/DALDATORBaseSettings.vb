' Holds one settings collection per base-class object, reads and writes it as an XML file of
' Header elements with Name and Value children, and spreads it through the object tree.
' LoadFromFile and PerformSettingsLoaded pass a collection to SetCache, which stores it, hands
' that same collection to every child's settings and raises the loaded event on the derived class.
' PerformSettingsSaving passes Nothing instead, which keeps the stored collection but raises the
' saving event down the tree, so handlers can write values before SaveToFile serialises Cache.
' SetSupportedKeys registers enum names as keys and rejects any name that is already collected.
Imports System.Xml

Namespace Classes
<System.Diagnostics.DebuggerDisplay("{ToString}")> _
<System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
Public Class DALDATORBaseSettings
  Implements INTERFACEs.IBaseSettings

  ''' <summary>
  ''' Note: Each base class instance of DALDATOR/Kernel should have one base settings property value
  ''' </summary>
  ''' <remarks></remarks>
  Private _vBaseClass As INTERFACEs.IBaseClass

  ''' <summary>
  ''' Current settings. A non-Nothing value passed to SetCache replaces this collection rather than
  ''' merging into it, and the same instance may be held by parent and child settings.
  ''' </summary>
  Private _vNameValueCollectionEx As NameValueCollectionEx
  Private _vFilename As String
  ''' <summary>
  ''' Starts as an empty array, so SupportedKeys and CollectedKeys never see Nothing before
  ''' SetSupportedKeys runs.
  ''' </summary>
  Private _vSupportedKeys() As String

  Private _vOldSettingsLoader As Boolean

#Region "Public methods"

  Public Sub New(ByVal vBaseClass As INTERFACEs.IBaseClass)
    _vBaseClass = vBaseClass
    _vNameValueCollectionEx = New NameValueCollectionEx
    Array.Resize(_vSupportedKeys, 0)
  End Sub

  ''' <summary>
  ''' A missing or zero-length file leaves the new collection empty, and that empty collection still
  ''' replaces the current settings through SetCache.
  ''' </summary>
  Public Overridable Sub LoadFromFile(ByVal vFilename As String) Implements DALDATOR.Core.INTERFACEs.IBaseSettings.LoadFromFile

    Dim vNameValueCollectionEx As New NameValueCollectionEx

    If IO.File.Exists(vFilename) Then
      If FileLen(vFilename) > 0 Then
        Try

          Using vXmlReader As XmlReader = XmlReader.Create(vFilename)

            Dim vName As String = Nothing
            Dim vValue As String = Nothing

            While vXmlReader.Read
              If vXmlReader.IsStartElement Then
                If vXmlReader.Name = "Name" Then
                  If vXmlReader.Read Then
                    vName = vXmlReader.Value
                  End If
                ElseIf vXmlReader.Name = "Value" Then
                  If vXmlReader.Read Then
                    vValue = vXmlReader.Value
                  End If
                End If
                ' A pair is added only once both Name and Value are non-empty. A Name whose Value
                ' is empty stays pending and is overwritten by the next Name.
                If [String].IsNullOrEmpty(vName) = False Then
                  If [String].IsNullOrEmpty(vValue) = False Then
                    ' Add ignores a name already present in any letter case, so the first
                    ' occurrence in the file wins.
                    vNameValueCollectionEx.Add(vName, vValue)
                    vName = Nothing
                    vValue = Nothing
                  End If
                End If
              End If
            End While

          End Using

        Catch ex As Exception
          ' On any read or parse error the partial collection is dropped and SetCache is never
          ' reached, so the current settings are left as they were.
          vNameValueCollectionEx.Dispose()
          Throw New IO.FileLoadException("Error loading settings.", ex)
        End Try
      Else

      End If
    Else

    End If

    ' The new collection replaces the old one, which stays as it is for any others that hold it.
    Call Me.SetCache(vNameValueCollectionEx)

  End Sub

  ''' <summary>
  ''' Passes the current collection through again, which pushes it to all children and raises the
  ''' loaded event without reading any file.
  ''' </summary>
  Public Overridable Sub PerformSettingsLoaded() Implements DALDATOR.Core.INTERFACEs.IBaseSettings.PerformSettingsLoaded

    Me.SetCache(Me.NameValueCollection)

  End Sub

  Public Overridable Sub SaveToFile(ByVal vFilename As String) Implements DALDATOR.Core.INTERFACEs.IBaseSettings.SaveToFile
    Call Basics.CheckFile(vFilename, System.IO.FileAccess.Write)
    Me._vFilename = vFilename
    ' Raises the saving event through the tree before writing, so values set by handlers end up in
    ' the file.
    Call Me.PerformSettingsSaving()

    Dim vSettings As New XmlWriterSettings
    vSettings.Indent = True

    ' Writes Settings, then per key Header with Name and Value children, which is the shape
    ' LoadFromFile reads back.
    Using vXmlWriter As XmlWriter = XmlWriter.Create(vFilename, vSettings)

      vXmlWriter.WriteStartDocument()
      vXmlWriter.WriteStartElement("Settings")

      Dim vNameValueCollectionEx As NameValueCollectionEx = Me.Cache
      Dim vKey As String
      For Each vKey In vNameValueCollectionEx.Keys
        vXmlWriter.WriteStartElement("Header")
        vXmlWriter.WriteElementString("Name", vKey)
        vXmlWriter.WriteElementString("Value", vNameValueCollectionEx.Get(vKey))
        vXmlWriter.WriteEndElement()
      Next

      vXmlWriter.WriteEndElement()
      vXmlWriter.WriteEndDocument()

    End Using


  End Sub

  Public Overridable Sub PerformSettingsSaving() Implements DALDATOR.Core.INTERFACEs.IBaseSettings.PerformSettingsSaving
    SetCache(Nothing)
  End Sub

  Public Overridable Sub SetCache(ByVal value As NameValueCollectionEx) Implements DALDATOR.Core.INTERFACEs.IBaseSettings.SetCache
    SetNameValueCollection(value)
  End Sub

  Private Sub SetNameValueCollection(ByVal value As NameValueCollectionEx) Implements INTERFACEs.IBaseSettings.SetNameValueCollection

    ' Nothing is the saving signal: the stored collection is kept, and only the events differ.
    If value Is Nothing Then
    Else
      Me._vNameValueCollectionEx = value
    End If

    Dim vBaseClass As INTERFACEs.IBaseClass
    Dim vBaseClassEx As INTERFACEs.IBaseClassEx

    ' Each child gets the same value, Nothing included, and recurses through its own SetCache, so
    ' every descendant receives the signal and shares one collection instance.
    For Each vObject As Object In Me._vBaseClass.ClassChilds
      vBaseClass = DALDATOR.Core.Classes.Basics.GetBaseClass(vObject)
      If vBaseClass Is Nothing Then
      Else
        vBaseClass.BaseSettings.SetCache(value)
      End If
    Next

    ' Only this object's derived class is notified; if it has none, no event is raised.
    vBaseClassEx = DALDATOR.Core.Classes.Basics.GetBaseClassEx(Me._vBaseClass.DerivedClass)

    If vBaseClassEx Is Nothing Then
    Else
      If value Is Nothing Then
        Call Me.WriteLine(vBaseClassEx.BaseClass, String.Format("__ESettingsSaving(,{0})", Me.ToString))
        vBaseClassEx.OnSettingsSaving(New EventArgs.SettingsEventArgs(Me))
        ' When IsImplementedEx is set, the event is raised a second time, on the object that
        ' BaseClassEx returns.
        If vBaseClassEx.BaseClass.IsImplementedEx Then
          vBaseClassEx.BaseClassEx.OnSettingsSaving(New EventArgs.SettingsEventArgs(Me))
        End If
      Else
        Call Me.WriteLine(vBaseClassEx.BaseClass, String.Format("__ESettingsLoaded(,{0})", Me.ToString))
        vBaseClassEx.OnSettingsLoaded(New EventArgs.SettingsEventArgs(Me))
        If vBaseClassEx.BaseClass.IsImplementedEx Then
          vBaseClassEx.BaseClassEx.OnSettingsLoaded(New EventArgs.SettingsEventArgs(Me))
        End If
      End If
    End If

  End Sub

  ''' <summary>
  ''' Traces go to the base class only while Debug.Enabled_BaseSettings is set.
  ''' </summary>
  Private Sub WriteLine(ByVal vBaseClass As DALDATORBaseClass, ByVal vText As String)
    If Debug.Enabled_BaseSettings = False Then
      Exit Sub
    End If
    vBaseClass.WriteLine(vText)
  End Sub

#End Region

#Region "SupportedKeys"

  ''' <summary>
  ''' The collected list holds this object's current supported keys plus those of every grandchild,
  ''' and each enum name found there throws ExSettingsKeyInUse.
  ''' </summary>
  Public Overridable Sub SetSupportedKeys(ByVal vEnumType As System.Type) Implements DALDATOR.Core.INTERFACEs.IBaseSettings.SetSupportedKeys

    Dim vListOfCollectedKeys As New List(Of String)
    vListOfCollectedKeys.AddRange(CollectedKeys)

    Dim vListOfSupportedKeys As New Generic.List(Of String)

    Dim vKey As String
    For Each vKey In [Enum].GetNames(vEnumType)

      Call Me.CheckIfKeyInUse(vListOfCollectedKeys, vKey, Me._vBaseClass)

      vListOfSupportedKeys.Add(vKey)
    Next

    Me._vSupportedKeys = vListOfSupportedKeys.ToArray

  End Sub

  Private Sub CheckIfKeyInUse(ByVal vList As List(Of String), ByVal vKey As String, ByVal vSettingsBaseClass As INTERFACEs.IBaseClass)
    If vList.Contains(vKey) = True Then
      Throw New ExSettingsKeyInUse(vKey, vSettingsBaseClass)
    End If
  End Sub

  'set value for NameValueCollectionEx
  Public Overridable Sub [Set](ByVal vName As [Enum], ByVal value As Object) Implements INTERFACEs.IBaseSettings.Set

    ' The enum name becomes the key. A value of 5 is stored as "5", and Nothing stays Nothing.
    If value Is Nothing Then
      Me.[Set](vName.ToString, Nothing)
    Else
      Me.[Set](vName.ToString, value.ToString)
    End If

  End Sub

  Public Overridable Sub [Set](ByVal vName As String, ByVal value As String) Implements INTERFACEs.IBaseSettings.Set

    ' Adds the name if it is new, ignoring case, and otherwise overwrites it. The name is not
    ' checked against SupportedKeys.
    NameValueCollection.Set(vName, value)

  End Sub

  Public Overridable Function [Get](ByVal vName As [Enum], ByVal vDefaultValue As Object) As String Implements INTERFACEs.IBaseSettings.Get
    If vDefaultValue Is Nothing Then
      Return Me.Get(vName.ToString, Nothing)
    Else
      Return Me.Get(vName.ToString, vDefaultValue.ToString)
    End If
  End Function

  Public Overridable Function [Get](ByVal vName As String, ByVal vDefaultValue As String) As String Implements INTERFACEs.IBaseSettings.Get
    Dim vString As String = Me._vNameValueCollectionEx.Get(vName)
    ' A missing key and an empty stored value both give the default. For example, a missing key
    ' read with default "10" returns "10".
    If [String].IsNullOrEmpty(vString) Then
      Return vDefaultValue
    Else
      Return vString
    End If
  End Function

#End Region

#Region "Public properties"

  Public Overridable ReadOnly Property Filename() As String Implements DALDATOR.Core.INTERFACEs.IBaseSettings.Filename
    Get
      Return Me._vFilename
    End Get
  End Property

  Public Overridable ReadOnly Property Cache() As NameValueCollectionEx Implements DALDATOR.Core.INTERFACEs.IBaseSettings.Cache
    Get
      Return NameValueCollection
    End Get
  End Property

  Private ReadOnly Property NameValueCollection() As NameValueCollectionEx Implements INTERFACEs.IBaseSettings.NameValueCollection
    Get
      Return Me._vNameValueCollectionEx
    End Get
  End Property

  Public Overridable ReadOnly Property IsEmpty() As Boolean Implements INTERFACEs.IBaseSettings.IsEmpty
    Get
      Return Me._vNameValueCollectionEx.Count = 0
    End Get
  End Property

  Public Overridable ReadOnly Property SupportedKeys() As String() Implements INTERFACEs.IBaseSettings.SupportedKeys
    Get
      Return Me._vSupportedKeys
    End Get
  End Property

  ''' <summary>
  ''' Starts with this object's own keys, then adds the keys of each object from
  ''' ClassChilds.GrandChilds, throwing ExSettingsKeyInUse with the child whose key repeats.
  ''' </summary>
  Public Overridable ReadOnly Property CollectedKeys() As String() Implements INTERFACEs.IBaseSettings.CollectedKeys
    Get

      Dim vListOfSupportedKeys As New Generic.List(Of String)
      vListOfSupportedKeys.AddRange(Me.SupportedKeys)

      Dim vChildBaseClass As DALDATOR.Core.INTERFACEs.IBaseClass

      For Each vObject As Object In Me._vBaseClass.ClassChilds.GrandChilds
        vChildBaseClass = Basics.GetBaseClass(vObject)
        If vChildBaseClass Is Nothing Then
        Else
          Dim vKey As String
          For Each vKey In vChildBaseClass.BaseSettings.SupportedKeys
            Call Me.CheckIfKeyInUse(vListOfSupportedKeys, vKey, vChildBaseClass)
            vListOfSupportedKeys.Add(vKey)
          Next
          vChildBaseClass = Nothing
        End If
      Next

      Return vListOfSupportedKeys.ToArray

    End Get
  End Property

#End Region

#Region "Internal methods: Dispose"

  ''' <summary>
  ''' Clears the collection in place, so any settings sharing the same instance see it emptied as
  ''' well.
  ''' </summary>
  Friend Sub Dispose()
    Me._vNameValueCollectionEx.Clear()
  End Sub

#End Region

#Region "Overrides methods"

  Public Overrides Function ToString() As String
    ' Gives, for example, "DALDATORBaseSettings; 3" or "DALDATORBaseSettings; Empty".
    Return String.Concat("DALDATORBaseSettings; ", IIf(IsEmpty, "Empty", Me.NameValueCollection.Count))
  End Function

#End Region

End Class
End Namespace
