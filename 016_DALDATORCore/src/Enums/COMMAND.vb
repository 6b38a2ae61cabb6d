Namespace Enums
''' <summary>
''' None is 0, and the rest are numbered by position, so reordering changes stored values.
''' </summary>
Public Enum COMMAND
    None
#Region "Infrared Camera"

    v19
    em
    ms
    pa
    su
    st
    vs

#End Region 'Infrared Camera

#Region "Thermo hygrometer"
    na
    [me]
#End Region 'Thermo hygrometer
End Enum 'COMMAND
End Namespace
