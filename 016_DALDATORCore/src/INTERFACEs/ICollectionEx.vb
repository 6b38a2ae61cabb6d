' Describes a general object collection assembled from function, property and event parts. It
' enumerates as IEnumerable(Of Object), can be disposed through both IDisposable and
' IDisposableEx, and holds a settable reference to another ICollectionEx.
Imports System.ComponentModel

Namespace INTERFACEs

    ''' <summary>
    ''' Enumerable list of objects; the list members are its own (ICollectionExFunction/Property).
    ''' </summary>
    <TypeConverter(GetType(ExpandableObjectConverter))> _
    Public Interface ICollectionEx
        Inherits _
            IEnumerable(Of Object), _
            ICollectionExFunction, _
            ICollectionExProperty, _
            ICollectionExEvent, _
            IDisposable,
            IDisposableEx

#Region "Custom"

        Sub SetCollectionEx(ByVal value As ICollectionEx)
        ReadOnly Property CollectionEx As ICollectionEx

#End Region

    End Interface

    Public Interface ICollectionExFunction

        Sub Add(ByVal vItem As Object)
        Sub Remove(ByVal vItem As Object)
        Sub AddRange(ByVal collection As IEnumerable(Of Object))
        Sub SetRange(ByVal collection As IEnumerable(Of Object))
        Function Equals(ByVal vObject1 As Object, ByVal vObject2 As Object) As Boolean
        Function Contains(ByVal vObject As Object) As Boolean
        Sub Clear()
        ''' <summary>
        ''' Clear has a parameterless form and one that takes a disposing flag.
        ''' </summary>
        Sub Clear(ByVal disposing As Boolean)
        Function ToArray() As Object()

    End Interface

    Public Interface ICollectionExProperty

        ''' <summary>
        ''' Because Item is the default property, callers can index the collection directly, as in
        ''' coll(0), instead of writing coll.Item(0).
        ''' </summary>
        Default ReadOnly Property Item(ByVal vIndex As Integer) As Object
        Property Items() As Object()
        ReadOnly Property Count() As Integer
        ReadOnly Property IsEmpty() As Boolean

    End Interface

End Namespace
