' Declares the notifications of a parameter: disposal, load end, read and write begin and end,
' send, range change and value change, plus the inherited error events. Only the range and value
' changes are declared as events here. The others supply just a delegate for the On method, a
' handler delegate type and the On method itself, so an implementing class declares those events
' on its own.
Namespace Obsolete.INTERFACEs
    Public Interface IPARAMEvent
        Inherits DALDATOR.Core.INTERFACEs.IErrorEvents

        '*************
        '*Interface
        '*************
        Delegate Sub OnDisposedDelegate(ByVal e As System.EventArgs)
        ''' <summary>
        ''' The first parameter of these handler delegates has a different name in each (Disposeder,
        ''' Initializeder and so on), but each is typed Object like a sender.
        ''' </summary>
        Delegate Sub _EDisposedEventHandler(ByVal Disposeder As Object, ByVal e As System.EventArgs)
        Sub OnDisposed(ByVal e As System.EventArgs)

        Delegate Sub OnLoadEndDelegate(ByVal e As System.EventArgs)
        Delegate Sub _ELoadEndEventHandler(ByVal Initializeder As Object, ByVal e As System.EventArgs)
        Sub OnLoadEnd(ByVal e As System.EventArgs)

        Delegate Sub OnReadBeginDelegate(ByVal e As System.EventArgs)
        Delegate Sub _EReadBeginEventHandler(ByVal ReadBeginer As Object, ByVal e As System.EventArgs)
        Sub OnReadBegin(ByVal e As System.EventArgs)

        Delegate Sub OnReadEndDelegate(ByVal e As System.EventArgs)
        Delegate Sub _EReadEndEventHandler(ByVal ReadEnder As Object, ByVal e As System.EventArgs)
        Sub OnReadEnd(ByVal e As System.EventArgs)

        Delegate Sub OnWriteBeginDelegate(ByVal e As System.EventArgs)
        Delegate Sub _EWriteBeginEventHandler(ByVal WriteBeginer As Object, ByVal e As System.EventArgs)
        Sub OnWriteBegin(ByVal e As System.EventArgs)

        Delegate Sub OnWriteEndDelegate(ByVal e As System.EventArgs)
        Delegate Sub _EWriteEndEventHandler(ByVal WriteEnder As Object, ByVal e As System.EventArgs)
        Sub OnWriteEnd(ByVal e As System.EventArgs)

        Delegate Sub OnSendDelegate(ByVal e As System.EventArgs)
        Sub OnSend(ByVal e As System.EventArgs)
        Delegate Sub _ESendEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)

        Delegate Sub OnRangeChangedDelegate(ByVal e As System.EventArgs)
        Event _ERangeChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ''' <summary>
        ''' The event is named _ERangeChanged but its raiser is OnTotalRangeChanged, so search for
        ''' both names when tracing range changes.
        ''' </summary>
        Sub OnTotalRangeChanged(ByVal e As System.EventArgs)

        Delegate Sub OnValueChangedDelegate(ByVal e As System.EventArgs)
        Event _EvalueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Sub OnValueChanged(ByVal e As System.EventArgs)
    End Interface
End Namespace
