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

    End Interface

End Namespace
