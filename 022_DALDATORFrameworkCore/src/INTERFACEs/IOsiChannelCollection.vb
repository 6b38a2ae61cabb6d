' Declares a channel collection that is both an ICollection and an IDisposableEx. It offers
' list-style add, range add, insert, remove and lookup of IOsiChannel items, and two properties
' that return an IOsiControl.
Option Compare Binary
Option Explicit On 
Option Infer Off
Option Strict On

Namespace INTERFACEs



Public Interface IOsiChannelCollection
  Inherits ICollection, IDisposableEx

  'New methods
  '-----------
  Sub Add(ByVal osiChannel As IOsiChannel)
  Sub AddRange(ByVal channelCollection() As IOsiChannel)
  Sub ClearItems()
  Sub Insert(ByVal index As Integer, ByVal osiChannel As IOsiChannel)
  Sub RemoveAt(ByVal index As Integer)
  Function Remove(ByVal osiChannel As IOsiChannel) As Boolean
  Function IndexOf(ByVal osiChannel As IOsiChannel) As Integer
  Function Contains(ByVal osiChannel As IOsiChannel) As Boolean

  ReadOnly Property Owner() As IOsiControl
  ''' <summary>
  ''' Items exposes the contents as a generic IList, while the default Item property indexes them by
  ''' integer position.
  ''' </summary>
  ReadOnly Property Items() As Global.System.Collections.Generic.IList(Of IOsiChannel)
  Default ReadOnly Property Item(ByVal index As Integer) As IOsiChannel


  'ICollection-specific properties
  '-------------------------------
  Shadows ReadOnly Property Count() As Integer


  ReadOnly Property OsiControl() As IOsiControl
End Interface

End Namespace
