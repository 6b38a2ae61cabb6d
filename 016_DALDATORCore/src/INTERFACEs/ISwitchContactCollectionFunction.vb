' Declares the collection operations: looking up a contact by a Double threshold, adding one or
' many contacts, replacing the contents with SetRange, and testing membership.
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.EventArgs

Namespace INTERFACEs
Public Interface ISwitchContactCollectionFunction


    Function Find(ByVal vThreshold As Double) As ISwitchContact
    Sub Add(ByVal vItem As ISwitchContact)
    Sub AddRange(ByVal collection As IEnumerable(Of ISwitchContact))
    Sub SetRange(ByVal collection As IEnumerable(Of ISwitchContact))
    Function Contains(ByVal vItem As ISwitchContact) As Boolean

End Interface
End Namespace
