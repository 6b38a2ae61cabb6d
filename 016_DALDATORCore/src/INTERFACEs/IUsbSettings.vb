' Adds no members to IPortSettings; it only gives USB settings their own type.
Imports DALDATOR.Core.Obsolete2.INTERFACEs

Namespace INTERFACEs
    Public Interface IUsbSettings
        Inherits IPortSettings


    End Interface
End Namespace
