Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.EventArgs

Namespace INTERFACEs
Public Interface ISwitchContactCollectionFunction


    ''' <summary>
    ''' Find is keyed by a Double, the same type as ISwitchContact.Threshold.
    ''' </summary>
    Function Find(ByVal vThreshold As Double) As ISwitchContact

End Interface
End Namespace
