Namespace Obsolete.Enums
    ''' <summary>
    ''' Name of the parametergroup
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ParamGroup
        ''' <summary>
        ''' None parametergroup selected
        ''' </summary>
        ''' <remarks></remarks>
        None
        ''' <summary>
        ''' Refers t the settinggroup
        ''' </summary>
        ''' <remarks></remarks>
        Settings
        ''' <summary>
        ''' Refers t the propertiesgroup
        ''' </summary>
        ''' <remarks></remarks>
        Properties
        ''' <summary>
        ''' Refers t the Pyromgroup
        ''' </summary>
        ''' <remarks></remarks>
        PyromFunc
    End Enum
End Namespace
