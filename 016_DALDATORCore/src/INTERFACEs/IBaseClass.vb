Imports DALDATOR.Framework.Core.Classes
Imports System.ComponentModel

Namespace INTERFACEs

    ''' <summary>
    ''' Combines class info and class events; declares no members of its own.
    ''' </summary>
    <Description("BaseClass")> _
    Public Interface IBaseClass : Inherits IClassInfoProperty, IClassInfoFunction, IBaseClassEvent
    End Interface

End Namespace
