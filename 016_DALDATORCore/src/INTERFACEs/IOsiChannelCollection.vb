' Declares a list-like container of IOsiChannel items tied to an IOsiControl, adding typed Add,
' Insert, Remove and lookup members to ICollection and IDisposableEx.
Namespace INTERFACEs
Public Interface IOsiChannelCollection
    Inherits System.Collections.ICollection, IDisposableEx

    Sub Add(ByVal osiChannel As IOsiChannel)
    Sub AddRange(ByVal channelCollection As IOsiChannel())
    Sub ClearItems()
    Sub Insert(ByVal index As Integer, ByVal osiChannel As IOsiChannel)
    Sub RemoveAt(ByVal index As Integer)
    Function Remove(ByVal osiChannel As IOsiChannel) As Boolean
    Function IndexOf(ByVal osiChannel As IOsiChannel) As Integer
    Function Contains(ByVal osiChannel As IOsiChannel) As Boolean

    ReadOnly Property Owner() As IOsiControl
    ReadOnly Property Items() As IList(Of IOsiChannel)
    Default ReadOnly Property Item(ByVal index As Integer) As IOsiChannel
    ''' <summary>
    ''' Shadows hides ICollection.Count from callers holding this interface type. Code holding the
    ''' object as ICollection still calls ICollection.Count, which implementers supply separately.
    ''' </summary>
    Shadows ReadOnly Property Count() As Integer
    ReadOnly Property OsiControl() As IOsiControl

End Interface
End Namespace
