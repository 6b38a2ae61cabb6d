Namespace INTERFACEs

    ''' <summary>
    ''' Collection that carries a base class for its errors, settings and disposal.
    ''' </summary>
    Public Interface IBaseCollectionClass
        Inherits IBaseClassEx
        Sub SetBaseCollectionClass(ByVal value As IBaseCollectionClass)
    End Interface

End Namespace
