' Stores string values under names that are unique without regard to case, and adds Enum-keyed
' overloads and a readable list of entries. Add and Get are shadowed, so they apply only when
' called through this type; through a NameValueCollection reference the base members run. Values
' are stored as single strings with BaseAdd and BaseSet and read back with BaseGet.
#Region "Imports"

Imports System.ComponentModel

#End Region 'Imports

Namespace Classes

    <TypeConverter(GetType(ExpandableObjectConverter))>
    <DebuggerDisplay("{ToString}")>
    Public Class NameValueCollectionEx
        Inherits Specialized.NameValueCollection
        Implements IDisposable

#Region "Constructors"

        '''<summary>
        ''' Constructor
        ''' </summary>
        Sub New()
        End Sub

#End Region 'Constructors

#Region "Methods"

        ''' <summary>
        ''' A name already present in any letter case is ignored, so the first value stays; the base
        ''' Add would instead append to it.
        ''' </summary>
        Public Shadows Sub Add(name As String, value As String)
            If Contains(name) = True Then
                Return
            End If
            BaseAdd(name, value)
        End Sub

        ''' <summary>
        ''' Scans every key in turn, ignoring letter case as the base collection does, so each Add
        ''' and Set costs time in proportion to Count.
        ''' </summary>
        Public Function Contains(name As String) As Boolean
            For Each key As String In Keys
                If String.Equals(key, name, StringComparison.InvariantCultureIgnoreCase) Then
                    Return True
                End If
            Next key
            Return False
        End Function

        Public Shadows Function [Get](name As [Enum]) As String
            Return [Get](name.ToString)
        End Function

        ''' <summary>
        ''' An unknown name gives Nothing.
        ''' </summary>
        Public Shadows Function [Get](name As String) As String
            Dim item As String = CStr(BaseGet(name))
            Return item
        End Function

        Public Sub [Set](name As [Enum], value As String)
            [Set](name.ToString, value)
        End Sub

        ''' <summary>
        ''' Replaces the value of an existing name instead of adding a second entry; a new name goes
        ''' through Add.
        ''' </summary>
        Public Sub [Set](name As String, value As String)
            If Contains(name) = False Then
                Add(name, value)
            Else
                BaseSet(name, value)
            End If
        End Sub

#Region "IDispose"

        Private _IsDisposed As Boolean

        ''' <summary>
        ''' Only marks the instance; no entries are released, so the collection stays usable after
        ''' Dispose.
        ''' </summary>
        Protected Overridable Overloads Sub Dispose(disposing As Boolean)
            If Not _IsDisposed Then
                If disposing Then
                End If
            End If
            _IsDisposed = True
        End Sub

        Public Overridable Overloads Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region 'IDispose

#Region "ToString"

        Public Overrides Function ToString() As String
            Return "NameValueCollectionEx; Count=" & Count
        End Function

#End Region 'ToString

#End Region 'Methods

#Region "Properties"

        Public Overrides ReadOnly Property Keys As Specialized.NameObjectCollectionBase.KeysCollection
            Get
                Return MyBase.Keys
            End Get
        End Property

        ''' <summary>
        ''' Each entry is shown as (key; value), with a missing or empty value shown as two double
        ''' quotes, for example (Port; "").
        ''' </summary>
        Public ReadOnly Property Items As String()
            Get
                Dim sList As New List(Of String)
                Dim sValue As String = Nothing

                For Each key As String In Keys
                    sValue = [Get](key)

                    If String.IsNullOrEmpty(sValue) = True Then
                        sValue = Chr(34) & Chr(34)
                    End If
                    sList.Add(String.Format("({0}; {1})", key, sValue))
                Next key

                Return sList.ToArray
            End Get
        End Property

#End Region 'Properties

    End Class

End Namespace 'Classes
