Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.Collections
Imports DALDATOR.Framework.Core.Obsolete.INTERFACEs

Namespace Obsolete.Classes

    ''' <summary>
    ''' Keeps protocol objects in insertion order. The last one added is the current protocol.
    ''' </summary>
    <Serializable()> Public Class DALDATORProtocolCollectionClass
        Inherits DALDATORBaseCollectionClass
        Implements IProtocolCollection

#Region " Constructors & Destructors "

        ''' <summary>
        '''     Constructor
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        Public Sub New()
            'Do Nothing
        End Sub

        ''' <summary>
        '''     Constructor
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        Public Sub New(ByVal vCollection As ICollection(Of DALDATORProtocolCollectionClass))
            MyBase.New(vCollection, GetType(DALDATORProtocolCollectionClass))
        End Sub

#End Region

#Region " Methods & Functions "

        '''<summary>Append</summary>
        Public Shadows Sub Add(ByVal obj As IProtocol) Implements IProtocolCollection.Add
            CheckIfNullOrEmpty(Me)
            MyBase.Add(obj)
        End Sub

        '''<summary>Remove</summary>
        Public Shadows Sub Remove(ByVal obj As IProtocol) Implements IProtocolCollection.Remove
            MyBase.Remove(obj)
        End Sub

        '''<summary>Contains</summary>
        Public Shadows Function Contains(ByVal obj As IProtocol) As Boolean Implements IProtocolCollection.Contains
            Return MyBase.Contains(obj)
        End Function

        '''<summary>IndexOf</summary>
        Public Shadows Function IndexOf(ByVal obj As IProtocol) As Integer Implements IProtocolCollection.IndexOf
            Return MyBase.IndexOf(obj)
        End Function

        '''<summary>Copy</summary>
        Public Sub Copy(ByVal obj As IProtocol)
            ' Stores a new DALDATORProtocolClass built from obj, not obj itself, and goes through
            ' Add.
            Add(New DALDATORProtocolClass(obj))
        End Sub

#End Region

#Region " Properties "

        '''<summary>Gets an element of the ITEMs.</summary> 
        <System.Runtime.CompilerServices.IndexerName("Item")> _
        Public Overloads ReadOnly Property Item(ByVal index As Integer) As DALDATORProtocolClass
            Get
                ' Items that are not DALDATORProtocolClass fail this cast.
                Return DirectCast(MyBase.Item(index), DALDATORProtocolClass)
            End Get
        End Property

        '''<summary>Gets the current Protocol</summary>
        Public ReadOnly Property CurProtocol() As IProtocol Implements IProtocolCollection.CurProtocol
            Get
                ' An empty collection gives Nothing rather than an error. After adding A then B,
                ' Count is 2 and Me(1), which is B, is returned.
                If Count = 0 Then Return Nothing
                Return DirectCast(Me(Count - 1), IProtocol)
            End Get
        End Property

#End Region

        Public Overrides Sub Dispose()

            If IsDisposed Then Exit Sub

            MyBase.Dispose()

        End Sub

        Public Function ToArray() As IProtocol() Implements IProtocolCollection.ToArray

            Dim listOf As New List(Of DALDATORProtocolClass)

            ' Each item must be a DALDATORProtocolClass or the cast throws. The returned array
            ' does not change with later adds.
            For Each item In Me
                listOf.Add(DirectCast(item, DALDATORProtocolClass))
            Next

            Return listOf.ToArray

        End Function

        Public Overrides Function ToString() As String
            Return MyBase.ToString
        End Function
    End Class

End Namespace
