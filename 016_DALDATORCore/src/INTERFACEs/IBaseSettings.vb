' Declares a key/value settings store held in two NameValueCollectionEx objects: one exposed as
' NameValueCollection and one as Cache, each replaceable through its own setter. Values are
' written by string key or by enum member and read back through Get. Both Get overloads return a
' string, even the enum overload, which takes an Object default. Key lists come back as string
' arrays, and the supported keys are set from a Type rather than from a list.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Classes
Imports System.ComponentModel

Namespace INTERFACEs
    <TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    Public Interface IBaseSettings
        Sub LoadFromFile(ByVal vFilename As String)
        Sub SaveToFile(ByVal vFilename As String)

        Sub PerformSettingsLoaded()
        Sub PerformSettingsSaving()

        ReadOnly Property Filename() As String
        Sub SetNameValueCollection(ByVal value As NameValueCollectionEx)
        Sub SetCache(ByVal value As NameValueCollectionEx)
        Sub [Set](ByVal vName As [Enum], ByVal value As [Object])
        Sub [Set](ByVal vName As String, ByVal value As String)
        Function [Get](ByVal vName As [Enum], ByVal vDefaultValue As Object) As String
        Function [Get](ByVal vName As String, ByVal vDefaultValue As String) As String
        ReadOnly Property NameValueCollection() As NameValueCollectionEx
        ReadOnly Property Cache() As NameValueCollectionEx
        ReadOnly Property IsEmpty() As Boolean

        Sub SetSupportedKeys(ByVal vEnumType As System.Type)
        ReadOnly Property SupportedKeys() As String()
        ReadOnly Property CollectedKeys() As String()

    End Interface
End Namespace
