' Event arguments that hold a record and read IsRunning, Extension, Path and LastRecordItem from
' it on each access. Handlers therefore see the record's current state, not a snapshot.
' RecordProtocolEventArgs passes its protocol to the same base, so these properties read from the
' protocol.
Imports DALDATOR.Core.INTERFACEs

Namespace EventArgs

Public Class RecordEventArgs : Inherits System.EventArgs : Implements IRecordProperty

  Private _vIRecordImpl As IRecord

  Public Sub New(vIRecordImpl As IRecord)
    ' A Nothing record makes every property read throw NullReferenceException.
    _vIRecordImpl = vIRecordImpl
  End Sub

  Public ReadOnly Property IsRunning As Boolean Implements IRecordProperty.IsRunning
    Get
      Return _vIRecordImpl.IsRunning
    End Get
  End Property

  Public ReadOnly Property Extension As String Implements IRecordProperty.Extension
    Get
      Return _vIRecordImpl.Extension
    End Get
  End Property

  Public ReadOnly Property Path As String Implements IRecordProperty.Path
    Get
      Return _vIRecordImpl.Path
    End Get
  End Property

  Public ReadOnly Property LastRecordItem As Object Implements IRecordProperty.LastRecordItem
    Get
      Return _vIRecordImpl.LastRecordItem
    End Get
  End Property
End Class

Public Class RecordProtocolEventArgs : Inherits EventArgs.RecordEventArgs : Implements IRecordProtocolProperty

  Private _vIRecordProtocol As IRecordProtocol

  Public Sub New(vIRecordProtocol As IRecordProtocol)
    MyBase.New(vIRecordProtocol)
    _vIRecordProtocol = vIRecordProtocol
  End Sub

End Class

End Namespace
