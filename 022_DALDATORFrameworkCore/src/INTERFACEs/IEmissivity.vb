' Declares a parameter with a read-write Single value and a read-only Range.
Option Explicit On
Option Infer On

Imports DALDATOR.Framework.Core.Structures

Namespace INTERFACEs
Public Interface IEmissivity
    Inherits IPARAM

    ReadOnly Property Range As Range

    Property Value As Single

End Interface
End Namespace
