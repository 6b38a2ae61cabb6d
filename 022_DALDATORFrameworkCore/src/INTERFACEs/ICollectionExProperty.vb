' Declares indexed, array, count and emptiness access to a collection; Item is the Default
' property, so c(i) reads an element.
Imports System
Imports System.ComponentModel

Namespace INTERFACEs
    Public Interface ICollectionExProperty

#Region "Properties (Implemented in CollectionEx)"
        Default ReadOnly Property Item(ByVal vIndex As Integer) As Object
        Property Items() As Object()
        ReadOnly Property Count() As Integer
        ReadOnly Property IsEmpty() As Boolean
#End Region

    End Interface
End Namespace
