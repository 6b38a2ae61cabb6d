' Declares start, stop, save and open commands plus path and extension setters.
Namespace INTERFACEs
  Public Interface IRecordFunction

    Sub SetPath(vPath As String)
    Sub SetExtension([extension] As String)

    Sub Start()
    Sub [Stop]()
    Sub [Save]()
    Sub [Open]()

  End Interface
End Namespace
