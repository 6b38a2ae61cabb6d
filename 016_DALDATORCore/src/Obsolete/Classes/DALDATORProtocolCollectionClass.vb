Option Explicit On
Option Strict On

Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.Obsolete.INTERFACEs

Namespace Obsolete.Classes
''' <summary>
''' Protocols are kept in the order they were added, and the last one is treated as the current
''' protocol.
''' </summary>
<System.Serializable()> Public Class DALDATORProtocolCollectionClass
    Inherits DALDATOR.Core.Classes.DALDATORBaseCollectionClass
    Implements IProtocolCollection

#Region "Constructor"
    Public Sub New()
    End Sub
    ''' <summary>
    ''' ctor from collection
    ''' </summary>
    Public Sub New(ByVal vCollection As ICollection(Of DALDATORProtocolCollectionClass))
        MyBase.New(If(vCollection Is Nothing, Nothing, New System.Collections.Generic.List(Of Object)(vCollection)))
    End Sub

#End Region


    ''' <summary>
    ''' add protocol
    ''' </summary>
    Public Overloads Sub Add(ByVal obj As IProtocol) Implements IProtocolCollection.Add
        CheckIfNullOrEmpty(Me)
        MyBase.Add(CType(obj, Object))
    End Sub
    ''' <summary>
    ''' remove protocol
    ''' </summary>
    Public Overloads Sub Remove(ByVal obj As IProtocol) Implements IProtocolCollection.Remove
        MyBase.Remove(CType(obj, Object))
    End Sub
    ''' <summary>
    ''' check if contains
    ''' </summary>
    Public Overloads Function Contains(ByVal obj As IProtocol) As Boolean Implements IProtocolCollection.Contains
        Return MyBase.Contains(CType(obj, Object))
    End Function
    Public Overloads Function IndexOf(ByVal obj As IProtocol) As Integer Implements IProtocolCollection.IndexOf
        Return MyBase.IndexOf(CType(obj, Object))
    End Function
    ''' <summary>
    ''' The stored entry is a new DALDATORProtocolClass built from obj, not obj itself. It also
    ''' becomes CurProtocol, since it is appended last.
    ''' </summary>
    Public Overloads Sub Copy(ByVal obj As IProtocol) Implements IProtocolCollection.Copy
        '## copy => new instance
        Me.Add(CType(New DALDATORProtocolClass(obj), IProtocol))
    End Sub

    ''' <summary>
    ''' prot collection
    ''' </summary>
    Default Public Overloads ReadOnly Property Item(ByVal index As Integer) As DALDATORProtocolClass Implements IProtocolCollection.Item
        Get
            ' Each stored item must be a DALDATORProtocolClass, or the cast throws
            ' InvalidCastException.
            Return CType(CType(MyBase.Item(index), IProtocol), DALDATORProtocolClass)
        End Get
    End Property
    Public ReadOnly Property CurProtocol() As IProtocol Implements IProtocolCollection.CurProtocol
        Get
            ' An empty collection gives Nothing instead of throwing. After adding A and then B,
            ' CurProtocol is B.
            If Me.Count = 0 Then Return Nothing
            Return CType(MyBase.Item(Me.Count - 1), IProtocol)
        End Get
    End Property

    ''' <summary>
    ''' dispose
    ''' </summary>
    Public Overrides Sub Dispose()
        '## check if already disposed
        If IsDisposed = True Then Exit Sub
        MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' Returns array
    ''' </summary>
    Public Shadows Function ToArray() As INTERFACEs.IProtocol()
        ' Same rule as Item: every entry must be a DALDATORProtocolClass for the cast to succeed.
        Dim arr As New List(Of DALDATORProtocolClass)
        For Each item As Object In Me
            arr.Add(CType(item, DALDATORProtocolClass))
        Next
        Return arr.ToArray
    End Function
    Public Overrides Function ToString() As String
        Return MyBase.ToString
    End Function
End Class
End Namespace
