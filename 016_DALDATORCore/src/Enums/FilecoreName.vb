Namespace Enums
''' <summary>
''' Is used to invoke the Filecore programm Windows Title value
''' </summary>
''' <remarks></remarks>
Friend Enum FilecoreName
    ''' <summary>
    ''' Powers of two, declared Friend so only this assembly sees them.
    ''' </summary>
    SAVE = 1
    SAVEAS = 2
    OPEN = 4
End Enum
End Namespace
