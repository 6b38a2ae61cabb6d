Imports System
Imports System.Collections
Imports System.Collections.Generic

Namespace INTERFACEs
    Public Interface ICollectionExFunction

#Region "Functions (Implemented in CollectionEx)"

        ''' <summary>
        ''' Add and Remove take single items; AddRange and SetRange take any IEnumerable(Of Object),
        ''' including arrays and lists.
        ''' </summary>
        Overloads Sub Add(ByVal vItem As Object)

        Overloads Sub Remove(ByVal vItem As Object)

        Overloads Sub AddRange(ByVal collection As System.Collections.Generic.IEnumerable(Of Object))

        Overloads Sub SetRange(ByVal collection As System.Collections.Generic.IEnumerable(Of Object))

        ''' <summary>
        ''' This Equals takes two arguments, so it is declared alongside Object.Equals(Object)
        ''' rather than replacing it.
        ''' </summary>
        Overloads Function Equals(ByVal vObject1 As Object, ByVal vObject2 As Object) As Boolean
        Function Contains(ByVal vObject As Object) As Boolean

        ''' <summary>
        ''' Remove items from collection and clear it
        ''' </summary>
        Overloads Sub Clear()
        Overloads Sub Clear(ByVal disposing As Boolean)

        ''' <summary>
        ''' Clone items of collection into an array and return it
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>
        ''' Used by Property items to return collection items as array
        ''' </remarks>
        Function ToArray() As Object()

#End Region

    End Interface 'ICollectionExFunction

End Namespace
