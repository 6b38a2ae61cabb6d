Namespace Obsolete.Enums
    ''' <summary>
    ''' Refers the options to write a target value that can be done
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum TargetFunc
        ''' <summary>
        ''' None of possible target settings
        ''' </summary>
        ''' <remarks></remarks>
        None
        ''' <summary>
        ''' A direct parameter value can be writen
        ''' </summary>
        ''' <remarks></remarks>
        value
        ''' <summary>
        ''' A min and max range parameter value can be writen
        ''' </summary>
        ''' <remarks></remarks>
        Range
    End Enum
End Namespace
