' Splits class description into two interfaces. One exposes a read-only name, type and kind flags;
' the other adds setters for name and type plus inheritance and implementation checks.
Namespace INTERFACEs
    ''' <summary>
    ''' Nothing here ties ClassName to ClassType; each has its own setter.
    ''' </summary>
    Public Interface IClassInfoProperty
        ReadOnly Property ClassName() As String
        ReadOnly Property ClassType() As System.Type


        ReadOnly Property IsBaseUserControl() As Boolean
        ReadOnly Property IsBaseForm() As Boolean
        ReadOnly Property IsBaseUI() As Boolean
        ReadOnly Property IsBaseClass() As Boolean

    End Interface
    Public Interface IClassInfoFunction
        Sub SetClassName(ByVal vNewClassName As String)
        Sub SetClassType(ByVal vNewClassType As System.Type)
        ''' <summary>
        ''' Each check is a read-only Boolean with no parameters, so what it tests must come from
        ''' the implementer's own state.
        ''' </summary>
        ReadOnly Property IsInherited() As Boolean
        ReadOnly Property IsInheritedEx() As Boolean
        ReadOnly Property IsImplemented() As Boolean
        ReadOnly Property IsImplementedEx() As Boolean

    End Interface

End Namespace
