' Event contract for parameters, adding load, read, write, send, change and disposal notifications
' to IErrorEvents. Seven of the notifications come as a triple: an On method, a delegate matching
' that method, and an _E…EventHandler delegate that takes a sender and the arguments. Range and
' value changes instead declare real events, _ERangeChanged and _EvalueChanged, next to
' OnTotalRangeChanged and OnValueChanged with their delegates.
Namespace INTERFACEs
    Public Interface IPARAMEvent
        Inherits IErrorEvents

        'https://msdn.microsoft.com/de-de/library/xhayhfhc.aspx

#Region "LoadEvents"
        Sub OnLoadEnd(e As System.EventArgs)
        Delegate Sub OnLoadEndDelegate(e As System.EventArgs)

        ''' <summary>
        ''' The first parameter takes the sender's role; its name changes from delegate to delegate,
        ''' but every handler delegate has the same shape.
        ''' </summary>
        Delegate Sub _ELoadEndEventHandler(Initializeder As Object, e As System.EventArgs)

#End Region

#Region "ReadEvents"
        Sub OnReadBegin(e As System.EventArgs)
        Delegate Sub OnReadBeginDelegate(e As System.EventArgs)
        Delegate Sub _EReadBeginEventHandler(ReadBeginer As Object, e As System.EventArgs)

        Sub OnReadEnd(e As System.EventArgs)
        Delegate Sub OnReadEndDelegate(e As System.EventArgs)
        Delegate Sub _EReadEndEventHandler(ReadEnder As Object, e As System.EventArgs)

#End Region

#Region "WriteEvents"
        Sub OnWriteBegin(e As System.EventArgs)
        Delegate Sub OnWriteBeginDelegate(e As System.EventArgs)
        Delegate Sub _EWriteBeginEventHandler(WriteBeginer As Object, e As System.EventArgs)

        Sub OnWriteEnd(e As System.EventArgs)
        Delegate Sub OnWriteEndDelegate(e As System.EventArgs)
        Delegate Sub _EWriteEndEventHandler(WriteEnder As Object, e As System.EventArgs)

#End Region

#Region "TransmissionEvents"
        Sub OnSend(e As System.EventArgs)
        Delegate Sub OnSendDelegate(e As System.EventArgs)
        Delegate Sub _ESendEventHandler(sender As Object, e As System.EventArgs)

#End Region

#Region "ChangedEvents"
        Sub OnTotalRangeChanged(e As System.EventArgs)
        Event _ERangeChanged(sender As Object, e As System.EventArgs)
        Delegate Sub OnRangeChangedDelegate(e As System.EventArgs)

        Sub OnValueChanged(e As System.EventArgs)
        Event _EvalueChanged(sender As Object, e As System.EventArgs)
        Delegate Sub OnValueChangedDelegate(e As System.EventArgs)

#End Region


        Delegate Sub _EDisposedEventHandler(Disposeder As Object, e As System.EventArgs)
        Sub OnDisposed(e As System.EventArgs)
        Delegate Sub OnDisposedDelegate(e As System.EventArgs)
    End Interface
End Namespace
