' Carries the IBaseSettings that raised a settings event and forwards Get, Set and key queries
' straight to it, so handlers work on that object's stored collection.
Namespace EventArgs
<System.Diagnostics.DebuggerNonUserCodeAttribute()> _
<System.Diagnostics.DebuggerDisplay("{ToString}")> _
Public Class SettingsEventArgs
  Inherits System.EventArgs

  Private _vBaseSettings As Core.INTERFACEs.IBaseSettings

  Public Sub New(ByVal vBaseSettings As Core.INTERFACEs.IBaseSettings)
    _vBaseSettings = vBaseSettings
  End Sub

  ''' <summary>
  ''' During a saving event, values set here go into the collection that SaveToFile writes next.
  ''' </summary>
  Public Overloads Sub [Set](ByVal vName As String, ByVal value As String)
    BaseSettings.Set(vName, value)
  End Sub

  Public Overloads Sub [Set](ByVal vName As [Enum], ByVal value As Object)
    BaseSettings.Set(vName, value)
  End Sub

  Public Overloads Function [Get](ByVal vName As String, ByVal vDefaultValue As String) As String
    Return BaseSettings.Get(vName, vDefaultValue)
  End Function

  ''' <summary>
  ''' Enum names become keys and defaults are converted with ToString; an empty or missing stored
  ''' value returns the default.
  ''' </summary>
  Public Overloads Function [Get](ByVal vName As [Enum], ByVal vDefaultValue As Object) As String
    Return BaseSettings.Get(vName, vDefaultValue)
  End Function

  Public ReadOnly Property BaseSettings() As Core.INTERFACEs.IBaseSettings
    Get
      Return Me._vBaseSettings
    End Get
  End Property

  Public ReadOnly Property IsEmpty() As Boolean
    Get
      ' True when the underlying collection holds no entries.
      Return _vBaseSettings.IsEmpty
    End Get
  End Property

  Public ReadOnly Property SupportedKeys() As String()
    Get
      Return _vBaseSettings.SupportedKeys
    End Get
  End Property

  Public ReadOnly Property CollectedKeys() As String()
    Get
      Return _vBaseSettings.CollectedKeys
    End Get
  End Property

  Public ReadOnly Property NameValueCollection() As Classes.NameValueCollectionEx
    Get
      ' For DALDATORBaseSettings this is the stored collection itself, which may be shared with
      ' parent and child settings.
      Return _vBaseSettings.NameValueCollection
    End Get
  End Property

  Public Overrides Function ToString() As String
    Return Me._vBaseSettings.ToString
  End Function

End Class
End Namespace
