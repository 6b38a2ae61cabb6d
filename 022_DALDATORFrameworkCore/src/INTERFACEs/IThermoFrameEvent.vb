Namespace INTERFACEs


  ''' <summary>
  ''' This follows the delegate, event and On... triple. Subscribers read Freezed, since the
  ''' arguments carry no value.
  ''' </summary>
  Public Interface IThermoFrameEvent
    ''' <summary>
    ''' Raised after setting new Freezed value.
    ''' </summary>
    ''' <param name="e">EventArgs</param>
    Delegate Sub OnFreezedChangedDelegate(e As System.EventArgs)
    ''' <summary>
    ''' Raised after setting new Freezed value.
    ''' </summary>
    ''' <param name="e">EventArgs</param>
    Event _EFreezedChanged(sender As Object, e As System.EventArgs)
    Sub OnFreezedChanged(e As System.EventArgs)

  End Interface

End Namespace
