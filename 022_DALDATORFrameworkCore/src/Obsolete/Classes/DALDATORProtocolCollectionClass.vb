' Holds protocol objects in an ordered list built on the shared base collection, with typed Add,
' Remove, Contains and IndexOf that forward to the base. The element at the highest index acts as
' the current protocol. Copy appends a new protocol built from a given one rather than the given
' instance itself.
Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.Obsolete.INTERFACEs

Namespace Obsolete.Classes

    <Serializable()> _
    Public Class DALDATORProtocolCollectionClass
        Inherits DALDATORBaseCollectionClass
        Implements IProtocolCollection

#Region "Contructors"

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal vCollection As ICollection(Of DALDATORProtocolCollectionClass))
            MyBase.New(vCollection, GetType(DALDATORProtocolCollectionClass))
        End Sub

#End Region

#Region "Methods"

        Public Overloads Sub Add(ByVal obj As IProtocol) Implements IProtocolCollection.Add
            Basics.CheckIfNullOrEmpty(Me)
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

        ''' <summary>
        ''' Appends a new DALDATORProtocolClass constructed from obj rather than obj itself, passing
        ''' it through Me.Add.
        ''' </summary>
        Public Sub Copy(ByVal obj As IProtocol) Implements IProtocolCollection.Copy
            Me.Add(New DALDATORProtocolClass(obj))
        End Sub

        Public Shadows ReadOnly Property Item(ByVal index As Integer) As DALDATORProtocolClass Implements IProtocolCollection.Item
            Get
                ' Throws InvalidCastException if the element is not a DALDATORProtocolClass.
                Return DirectCast(MyBase.Item(index), DALDATORProtocolClass)
            End Get
        End Property

        ''' <summary>
        ''' Reads the element at the highest index, so with three elements it returns index 2. An
        ''' empty collection yields Nothing instead of an out-of-range access.
        ''' </summary>
        Public ReadOnly Property CurProtocol As IProtocol Implements IProtocolCollection.CurProtocol
            Get
                If Me.Count = 0 Then
                    Return Nothing
                End If
                Return DirectCast((MyBase.Item(Me.Count - 1)), IProtocol)
            End Get
        End Property

#End Region

#Region "Interface"

#Region " IDisposable Support "

        ''' <summary>
        ''' The IsDisposed guard makes repeated Dispose calls return early without reaching the base
        ''' a second time.
        ''' </summary>
        Public Overrides Sub Dispose()
            If Me.IsDisposed = True Then Exit Sub
            MyBase.Dispose()

        End Sub

#End Region

#Region "ToArray"

        ''' <summary>
        ''' Each element is cast to DALDATORProtocolClass, and the typed list's array is returned as
        ''' IProtocol() through array covariance. Any element of another type throws
        ''' InvalidCastException.
        ''' </summary>
        Public Shadows Function ToArray() As IProtocol()

            Dim Collection As New List(Of DALDATORProtocolClass)

            For Each obj As Object In Me
                Collection.Add(DirectCast(obj, DALDATORProtocolClass))
            Next

            Return Collection.ToArray
        End Function

#End Region

#Region "ToString"

        Public Overrides Function ToString() As String
            Return MyBase.ToString
        End Function

#End Region

#End Region

    End Class

End Namespace
