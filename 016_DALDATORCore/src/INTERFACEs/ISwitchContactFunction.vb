' Declares setters for name, threshold and color, one at a time or all together through SetData.
Namespace INTERFACEs
Public Interface ISwitchContactFunction


    Overloads Sub SetData(ByVal vName As String, ByVal vThreshold As Double, ByVal vColor As Color)
    Sub SetName(ByVal value As String)
    Sub SetThreshold(ByVal value As Double)
    Sub SetColor(ByVal value As Color)


End Interface
End Namespace
