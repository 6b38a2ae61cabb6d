Namespace Obsolete.Enums
    ''' <summary>
    ''' Type of the Portconnection
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum PORTtype
        ''' <summary>
        ''' Data exchange via a serial connection
        ''' </summary>
        ''' <remarks></remarks>
        COM
        ''' <summary>
        ''' Data exchange via a Ethernet connection
        ''' </summary>
        ''' <remarks></remarks>
        Ethernet
    End Enum
End Namespace
