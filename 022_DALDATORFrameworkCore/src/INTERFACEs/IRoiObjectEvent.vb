' Declares the temperature-data-available event with a plain System.EventArgs payload.
Namespace INTERFACEs
  Public Interface IRoiObjectEvent

    Delegate Sub _ETempDataAvailableEventHandler(sender As Object, e As System.EventArgs)
    Event _ETempDataAvailable As _ETempDataAvailableEventHandler

  End Interface
End Namespace
