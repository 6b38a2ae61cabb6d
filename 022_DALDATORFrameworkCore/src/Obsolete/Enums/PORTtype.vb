' Two port kinds, COM and Ethernet, which SelectPORTByType uses to pick a port in the obsolete
' port collection.
Namespace Obsolete.Enums

    Public Enum PORTtype
        COM
        Ethernet
    End Enum


End Namespace
