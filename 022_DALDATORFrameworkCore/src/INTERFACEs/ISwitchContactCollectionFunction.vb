' Looks up a switch contact by a Double threshold value.
Namespace INTERFACEs

  Public Interface ISwitchContactCollectionFunction

    Function Find(vThreshold As Double) As ISwitchContact

  End Interface

End Namespace
