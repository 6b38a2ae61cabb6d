' Event data naming which monitored source reported a content change and the ITCollection
' involved.
Namespace EventArgs
    ''' <summary>
    ''' DebuggerNonUserCode makes the debugger step over this class.
    ''' </summary>
    <DebuggerNonUserCode>
    Public Class MonitorContentChangedEventArgs : Inherits System.EventArgs

        ''' <summary>
        ''' The values are explicit, so an integer 0 to 3 converts to a named member; other integers
        ''' still convert but match no name.
        ''' </summary>
        Enum Monitored
            USB__removed = 0
            USB__added = 1
            USB__registry = 2
            DRV__fileWatcher = 3
        End Enum

        ''' <summary>
        ''' Dim fields in a class are Private.
        ''' </summary>
        Dim _source As Monitored
        Dim _sender As INTERFACEs.ITCollection

        ''' <summary>
        ''' Both values are fixed at construction; sender is not checked and may be Nothing.
        ''' </summary>
        Sub New(sender As INTERFACEs.ITCollection, source As Monitored)
            _sender = sender
            _source = source
        End Sub

        Public ReadOnly Property Source As Monitored
            Get
                Return _source
            End Get
        End Property
        Public ReadOnly Property Sender As INTERFACEs.ITCollection
            Get
                Return _sender
            End Get
        End Property

    End Class
End Namespace
