' Keeps an ordered, serializable list of protocol records on top of DALDATORBaseCollectionClass
' and exposes it through IProtocolCollection. Add, Remove, Contains and IndexOf delegate to the
' base list, while Copy sends a freshly built DALDATORProtocolClass through Add. CurProtocol reads
' the last entry, and Item and ToArray cast entries to DALDATORProtocolClass.
Imports System.IO.Ports
Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Obsolete.Classes
Imports DALDATOR.Framework.Core.Obsolete.INTERFACEs

#Region " DALDATORProtocolCollectionClass "

Namespace Obsolete.Classes
  <Serializable()> _
  Public Class DALDATORProtocolCollectionClass
    Inherits DALDATORBaseCollectionClass
    Implements INTERFACEs.IProtocolCollection

#Region "Public Methods"

    Public Sub New()
      MyBase.New()
    End Sub
    Public Sub New(ByVal vCollection As ICollection(Of DALDATORProtocolCollectionClass))
      ' Hands the source collection to the base together with this collection class's own type,
      ' not the element type.
      MyBase.New(vCollection, GetType(DALDATORProtocolCollectionClass))
    End Sub
    Public Overloads Sub Add(ByVal obj As INTERFACEs.IProtocol) Implements [INTERFACEs].[IProtocolCollection].Add
      ' Runs the check on this collection rather than on obj; Copy also reaches the base list
      ' through this step.
      Basics.CheckIfNullOrEmpty(Me)
      MyBase.Add(obj)
    End Sub
    Public Overloads Sub Remove(ByVal obj As INTERFACEs.IProtocol) Implements [INTERFACEs].[IProtocolCollection].Remove
      MyBase.Remove(obj)
    End Sub
    ''' <summary>
    ''' Shadows rather than overloads, so callers holding a base-typed reference reach the base
    ''' Contains directly.
    ''' </summary>
    Public Shadows Function Contains(ByVal obj As INTERFACEs.IProtocol) As Boolean Implements [INTERFACEs].[IProtocolCollection].Contains
      Contains = MyBase.Contains(obj)
    End Function
    Public Shadows Function IndexOf(ByVal obj As INTERFACEs.IProtocol) As Integer Implements [INTERFACEs].[IProtocolCollection].IndexOf
      IndexOf = MyBase.IndexOf(obj)
    End Function
    Public Sub Copy(ByVal obj As INTERFACEs.IProtocol) Implements [INTERFACEs].[IProtocolCollection].Copy
      ' Stores a new DALDATORProtocolClass built from obj, not obj itself.
      Add(New DALDATORProtocolClass(obj))
    End Sub

    Public Overloads ReadOnly Property Item(ByVal index As Integer) As DALDATORProtocolClass
      Get
        ' CType throws InvalidCastException when the entry at index is some other IProtocol type.
        Return CType(MyBase.Item(index), DALDATORProtocolClass)
      End Get
    End Property

#End Region

#Region "Properties"

    Public ReadOnly Property CurProtocol() As INTERFACEs.IProtocol Implements [INTERFACEs].[IProtocolCollection].CurProtocol
      Get
        ' Nothing rather than an exception when the list is empty.
        If Count = 0 Then Return Nothing
        ' Returns the most recently appended record. For example, with 3 records it returns index
        ' 2. Going through the ObjectCollectionBase indexer avoids the typed Item property below.
        Return DirectCast(DirectCast(Me, ObjectCollectionBase)(Count - 1), INTERFACEs.IProtocol)
      End Get
    End Property

#End Region

    Public Overrides Sub Dispose()
      ' Calls made after disposal return here without reaching the base Dispose.
      If IsDisposed Then Exit Sub
      MyBase.Dispose()
    End Sub

    Public Function ToArray() As [INTERFACEs].[IProtocol]() Implements [INTERFACEs].[IProtocolCollection].ToArray
      Dim lList As New System.Collections.Generic.List(Of DALDATORProtocolClass)
      For Each lObj In Me
        ' DirectCast raises InvalidCastException for any record that is not a
        ' DALDATORProtocolClass.
        lList.Add(DirectCast(lObj, DALDATORProtocolClass))
      Next
      ' Array covariance lets the DALDATORProtocolClass array be returned as IProtocol(); an empty
      ' collection yields an empty array.
      Return lList.ToArray
    End Function

    Public Overrides Function ToString() As String
      Return MyBase.ToString
    End Function

  End Class
End Namespace

#End Region
