' RecordEventArgs exposes a recorder's running state, file extension, path and last item, reading
' each from the wrapped IRecord when accessed. RecordProtocolEventArgs hands the same object to
' the base constructor, so the inherited properties read from the protocol recorder, and it also
' keeps that object under its IRecordProtocol type.
Imports DALDATOR.Framework.Core.INTERFACEs
Namespace EventArgs
    Public Class RecordEventArgs
        Inherits System.EventArgs
        Implements IRecordProperty

        ''' <summary>
        ''' Must be non-Nothing, because every property dereferences it.
        ''' </summary>
        Private _vIRecordImpl As IRecord


        Public Sub New(ByVal vIRecordImpl As IRecord)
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

        ''' <summary>
        ''' Typed as Object, so handlers must know the concrete item type to use it.
        ''' </summary>
        Public ReadOnly Property LastRecordItem As Object Implements IRecordProperty.LastRecordItem
            Get
                Return _vIRecordImpl.LastRecordItem
            End Get
        End Property
    End Class
    Public Class RecordProtocolEventArgs
        Inherits RecordEventArgs
        Implements IRecordProtocolProperty


        Private _vIRecordProtocol As IRecordProtocol

        Public Sub New(ByVal vIRecordProtocol As IRecordProtocol)
            MyBase.New(vIRecordProtocol)
            _vIRecordProtocol = vIRecordProtocol

        End Sub
    End Class

End Namespace
