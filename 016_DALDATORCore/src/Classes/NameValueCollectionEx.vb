' Specialises NameValueCollection so that, through Add and Set, each name keeps a single value:
' Add skips names already present and Set overwrites them, and both match names regardless of
' letter case. Items renders the pairs for display. Dispose only marks the object as disposed and
' leaves its entries in place.
Imports System.Collections.Specialized

Namespace Classes
<System.Diagnostics.DebuggerDisplay("{ToString}")> _
<System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
Public Class NameValueCollectionEx
    Inherits NameValueCollection
    Implements IDisposable

  Private _IsDisposed As Boolean

#Region "Specific methods"

    ''' <summary>
    ''' An existing name keeps its first value, so adding "A" and then "a" stores only the first
    ''' entry.
    ''' </summary>
    Public Sub Add(ByVal name As String, ByVal value As String)
    If Me.Contains(name) Then
    Else
      Me.BaseAdd(name, value)
    End If
    End Sub

    ''' <summary>
    ''' Linear scan over the keys, ignoring letter case as the base collection does.
    ''' </summary>
    Public Function Contains(ByVal name As String) As Boolean
        For Each key As String In Me.Keys
            If String.Equals(key, name, StringComparison.InvariantCultureIgnoreCase) Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Overloads Function [Get](ByVal name As System.Enum) As String
        Return [Get](name.ToString)
    End Function

    Public Overloads Function [Get](ByVal name As String) As String
        ' Returns Nothing for a name that is not present.
        Return Me.BaseGet(name)
    End Function

    Public Sub [Set](ByVal name As System.Enum, ByVal value As String)
        [Set](name.ToString, value)
    End Sub

    Public Sub [Set](ByVal name As String, ByVal value As String)
    If Me.Contains(name) = False Then
      Me.Add(name, value)
    Else
      ' A Nothing value is stored as Nothing, not skipped.
      Me.BaseSet(name, value)
    End If
    End Sub

    Public Overrides ReadOnly Property Keys() As NameObjectCollectionBase.KeysCollection
        Get
            Return MyBase.Keys
        End Get
    End Property

    Public ReadOnly Property Items() As String()
        Get
            Dim vList As New List(Of String)
            Dim vValue As String = Nothing
            For Each vKey As String In Me.Keys
                vValue = Me.Get(vKey)
                ' Missing or empty values show as two quote characters, so key Width with no value
                ' gives (Width; "").
                If String.IsNullOrEmpty(vValue) Then
                    vValue = """"""
                End If
                vList.Add(String.Format("({0}; {1})", vKey, vValue))
            Next
            Return vList.ToArray
        End Get
    End Property

#End Region

#Region "Inherited methods: Dispose"

  Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
    If Me._IsDisposed Then

    Else
      If disposing Then
      Else
      End If
    End If
    Me._IsDisposed = True
  End Sub

  Public Overridable Overloads Sub Dispose() Implements IDisposable.Dispose
    Call Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub

#End Region

#Region "Overrides methods"

    Public Overrides Function ToString() As String
        Return "NameValueCollectionEx; Count=" & Me.Count
    End Function

#End Region

End Class
End Namespace
