Imports DALDATOR.Core.Enums

Namespace Obsolete.INTERFACEs

    ''' <summary>
    ''' extends Tempunit by value property, you can set the variable to a PARAMO value
    ''' </summary>
    ''' <remarks>IUnit for Temp, Press, Speed</remarks>
    Public Interface IUnit
        Inherits IPARAM

        Property Value() As TempUnit

        ''' <summary>
        ''' IsC and IsF are separate settable flags; the interface itself does not tie them to
        ''' Value.
        ''' </summary>
        Property IsC As Boolean

        Property IsF As Boolean

    End Interface

End Namespace
