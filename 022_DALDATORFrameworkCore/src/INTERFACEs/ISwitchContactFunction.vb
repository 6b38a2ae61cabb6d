' Sets contact name, threshold and color together via SetData or individually.
Namespace INTERFACEs

  Public Interface ISwitchContactFunction

    Sub SetData(vName As String, vThreshold As Double, vColor As Color)
    Sub SetName(value As String)
    Sub SetThreshold(value As Double)
    Sub SetColor(value As Color)


  End Interface

End Namespace
