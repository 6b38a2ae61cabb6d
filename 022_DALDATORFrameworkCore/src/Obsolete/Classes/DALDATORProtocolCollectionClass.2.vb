Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.Classes.Basics
Imports DALDATOR.Framework.Core.Obsolete.INTERFACEs

Namespace Obsolete.Classes

<Serializable()>
Public Class DALDATORProtocolCollectionClass
    Inherits DALDATORBaseCollectionClass
    Implements IProtocolCollection


#Region " Constructors "


    ''' <summary>
    ''' Construct a new class
    ''' The Default constructor
    ''' </summary>
    Public Sub New()

        MyBase.New()

    End Sub


    ''' <summary>
    ''' Construct a new class
    ''' </summary>
    Public Sub New(ByVal vCollection As ICollection(Of DALDATORProtocolCollectionClass))
        MyBase.New(vCollection, GetType(DALDATORProtocolCollectionClass))
    End Sub


#End Region

#Region " Methods "


    ''' <summary>
    ''' Add IProtocol type objects to the collection
    ''' </summary>
    Public Overloads Sub Add(ByVal obj As IProtocol) Implements IProtocolCollection.Add

        CheckIfNullOrEmpty(Me)

        MyBase.Add(obj)

    End Sub


    Public Overloads Sub Remove(ByVal obj As IProtocol) Implements IProtocolCollection.Remove

        MyBase.Remove(obj)

    End Sub


    Public Overloads Function Contains(ByVal obj As IProtocol) As Boolean Implements IProtocolCollection.Contains

        Return MyBase.Contains(obj)

    End Function


    Public Overloads Function IndexOf(ByVal obj As IProtocol) As Integer Implements IProtocolCollection.IndexOf

        Return MyBase.IndexOf(obj)

    End Function


    Public Overloads Sub Copy(ByVal obj As IProtocol) Implements IProtocolCollection.Copy

        ' Adds a new DALDATORProtocolClass built from obj, not obj itself, and goes through Add so
        ' its check applies.
        Add(New DALDATORProtocolClass(obj))

    End Sub


#End Region

#Region " Interfaces "


#Region " IProtocolCollection "


    Default Public Shadows ReadOnly Property Item(ByVal index As Integer) As DALDATORProtocolClass
        Get

            ' An element that is not a DALDATORProtocolClass makes the cast throw
            ' InvalidCastException.
            Return CType(MyBase.Item(index), DALDATORProtocolClass)

        End Get

    End Property

    ''' <summary>
    '''     Currency, where we expect to reference the last Item that was added but not-yet processed.
    '''     This Property can be NULL and should be tested for NULL before use.
    ''' </summary>
    ''' <returns>The last added Item() or NULL if the Last Entry is not available or applicable</returns>
    ''' <example>
    ''' <code>
    '''       Dim vProtocol As IProtocol = DataBaseProtocols.Add( sPDUName, "RX", 35 ).CurProtocol.Add( sReference, sDirection, nLength, vValue, nOffset, nSize, nFrom, nTo, nActive, nSource )
    ''' </code>
    ''' </example>
    Public ReadOnly Property CurProtocol() As IProtocol Implements IProtocolCollection.CurProtocol
        Get

            ' An empty collection gives Nothing, so callers must test the result.
            If Count = 0 Then
                Return Nothing
            Else
                ' The last element is the most recently added; with Count 3 this reads index 2.
                ' Indexing through ObjectCollection bypasses the shadowed Item.
                Return CType(CType(Me, ObjectCollection)(Count - 1), IProtocol)
            End If

        End Get

    End Property


#Region " IBaseClassEx "


    Public Overrides Sub Dispose()

        ' Calls after the first Dispose do nothing.
        If Not IsDisposed Then
            MyBase.Dispose()
        End If

    End Sub


#End Region

#End Region

#Region " IBaseClass "


    ''' <summary>
    ''' Transform the collection to a Protocols Array
    ''' </summary>
    Public Function ToArray() As IProtocol() Implements IProtocolCollection.ToArray

        ' Every element must be a DALDATORProtocolClass; order is kept and an empty collection
        ' gives an empty array.
        Dim vCol As New List(Of DALDATORProtocolClass)

        For Each oData As Object In Me
            vCol.Add(CType(oData, DALDATORProtocolClass))
        Next

        ' The array's runtime type is DALDATORProtocolClass(), so storing another IProtocol
        ' implementation into it throws ArrayTypeMismatchException.
        Return vCol.ToArray

    End Function


    Public Overrides Function ToString() As String
        Return MyBase.ToString
    End Function


#End Region

#End Region

End Class

End Namespace
