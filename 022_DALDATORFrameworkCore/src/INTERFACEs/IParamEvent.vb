' Declares the parameter event contract on top of IErrorEvents. It has raiser methods for load
' end, read and write begin and end, send, total range change, value change and disposal, two
' public events for range and value changes, and delegate types for both raiser and handler
' shapes. The On* raisers take only an EventArgs, while the _E*EventHandler delegates take a
' sender followed by an EventArgs.
Namespace INTERFACEs
Public Interface IPARAMEvent
  Inherits IErrorEvents

#Region "Event"


#Region "may to extend ErrorEvents 'IsIDisposableExR"
#End Region

  Sub OnLoadEnd(ByVal e As System.EventArgs)
  Sub OnReadBegin(ByVal e As System.EventArgs)
  Sub OnReadEnd(ByVal e As System.EventArgs)
  Sub OnWriteBegin(ByVal e As System.EventArgs)
  Sub OnWriteEnd(ByVal e As System.EventArgs)
  Sub OnSend(ByVal e As System.EventArgs)
  Event _ERangeChanged(ByVal sender As Object, ByVal e As System.EventArgs)
  ''' <summary>
  ''' warm, no valueEvent; but OnRangeChanged effect ValueChanged
  ''' </summary>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Sub OnTotalRangeChanged(ByVal e As System.EventArgs)


  ''' <summary>
  ''' Value changes have their own event, kept apart from _ERangeChanged, with OnValueChanged as the
  ''' raiser.
  ''' </summary>
  Event _EvalueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
  Sub OnValueChanged(ByVal e As System.EventArgs)

  ''' <summary>
  ''' OnDisposed here takes System.EventArgs, while the palette disposed event uses
  ''' PaletteChangedEventArgs.
  ''' </summary>
  Sub OnDisposed(ByVal e As System.EventArgs)

#Region "EventDelegate"

  ''' <summary>
  ''' Each On*Delegate takes a single EventArgs, the same shape as the raiser methods above.
  ''' </summary>
  Delegate Sub OnDisposedDelegate(ByVal e As System.EventArgs)
  Delegate Sub OnLoadEndDelegate(ByVal e As System.EventArgs)
  Delegate Sub OnReadBeginDelegate(ByVal e As System.EventArgs)
  Delegate Sub OnReadEndDelegate(ByVal e As System.EventArgs)
  Delegate Sub OnWriteBeginDelegate(ByVal e As System.EventArgs)
  Delegate Sub OnWriteEndDelegate(ByVal e As System.EventArgs)
  Delegate Sub OnSendDelegate(ByVal e As System.EventArgs)
  Delegate Sub OnRangeChangedDelegate(ByVal e As System.EventArgs)
  Delegate Sub OnValueChangedDelegate(ByVal e As System.EventArgs)

  ''' <summary>
  ''' These handler delegates follow the usual .NET event shape: a sender object first, then the
  ''' EventArgs.
  ''' </summary>
  Delegate Sub _EDisposedEventHandler(ByVal Disposeder As Object, ByVal e As System.EventArgs)
  Delegate Sub _ELoadEndEventHandler(ByVal Initializeder As Object, ByVal e As System.EventArgs)
  Delegate Sub _EReadBeginEventHandler(ByVal ReadBeginer As Object, ByVal e As System.EventArgs)
  Delegate Sub _EReadEndEventHandler(ByVal ReadEnder As Object, ByVal e As System.EventArgs)
  Delegate Sub _ESendEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
  Delegate Sub _EWriteBeginEventHandler(ByVal WriteBeginer As Object, ByVal e As System.EventArgs)
  Delegate Sub _EWriteEndEventHandler(ByVal WriteEnder As Object, ByVal e As System.EventArgs)

#End Region

#End Region
End Interface
End Namespace
