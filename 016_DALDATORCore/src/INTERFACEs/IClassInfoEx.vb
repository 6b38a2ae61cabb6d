Namespace INTERFACEs

    ''' <summary>
    ''' Class name, type and kind of a class, with the derived class it stands for.
    ''' </summary>
    Public Interface IClassInfo
        Inherits IClassInfoProperty, IClassInfoFunction, IDerivedClass
    End Interface

End Namespace
