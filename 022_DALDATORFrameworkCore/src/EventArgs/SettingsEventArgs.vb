' Event data wrapping one IBaseSettings and forwarding every call to it: Set and Get by string or
' enum key, IsEmpty, the supported and collected key lists, the name-value collection and
' ToString.
Option Explicit On

Imports DALDATOR.Framework.Core.INTERFACEs

Namespace EventArgs

  <DebuggerNonUserCode(), DebuggerDisplay("{ToString}")> _
  Public Class SettingsEventArgs
    Inherits System.EventArgs

    Private _vBaseSettings As IBaseSettings

    ''' <summary>
    ''' vBaseSettings is stored without a check; every member except BaseSettings dereferences it,
    ''' so it must not be Nothing.
    ''' </summary>
    Public Sub New(ByVal vBaseSettings As IBaseSettings)
      _vBaseSettings = vBaseSettings
    End Sub

    ''' <summary>
    ''' Sets an object in BaseSettings for a given key.
    ''' </summary>
    Public Sub [Set](ByVal vName As String, ByVal value As String)
      BaseSettings.Set(vName, value)
    End Sub

    ''' <summary>
    ''' The enum overload accepts any Object value, while the string overload accepts only strings.
    ''' </summary>
    Public Sub [Set](ByVal vName As [Enum], ByVal value As Object)
      BaseSettings.Set(vName, value)
    End Sub

    ''' <summary>
    ''' Gets an object from BaseSettings for a given key.
    ''' </summary>
    ''' <returns>Returns the requested object from BaseSettings.</returns>
    Public Function [Get](ByVal vName As String, ByVal vDefaultValue As String) As String
      Return BaseSettings.Get(vName, vDefaultValue)
    End Function

    ''' <summary>
    ''' The enum overload takes an Object default but still returns a String.
    ''' </summary>
    Public Function [Get](ByVal vName As [Enum], ByVal vDefaultValue As Object) As String
      Return BaseSettings.Get(vName, vDefaultValue)
    End Function

    Public ReadOnly Property BaseSettings() As IBaseSettings
      Get
        Return _vBaseSettings
      End Get
    End Property

    ''' <summary>
    ''' IsEmpty
    ''' </summary>
    Public ReadOnly Property IsEmpty() As Boolean
      Get
        Return _vBaseSettings.IsEmpty()
      End Get
    End Property

    Public ReadOnly Property SupportedKeys() As String()
      Get
        Return _vBaseSettings.SupportedKeys()
      End Get
    End Property

    Public ReadOnly Property CollectedKeys() As String()
      Get
        Return _vBaseSettings.CollectedKeys()
      End Get
    End Property

    Public ReadOnly Property NameValueCollection() As Classes.NameValueCollectionEx
      Get
        Return _vBaseSettings.NameValueCollection()
      End Get
    End Property

    Public Overrides Function ToString() As String
      ' Used by DebuggerDisplay, so the debugger shows the wrapped settings' text.
      Return _vBaseSettings.ToString
    End Function

  End Class

End Namespace
