Namespace Enums
Public Enum AnalogOutput
#Region "None"
    None = 0
#End Region 'None

#Region "OBSOLETE"

#End Region 'OBSOLETE


#Region "CURRENT"

    ''' <summary>
    ''' Starts at 1 because None takes 0, which is one above AnalogOutputRangeOption.
    ''' </summary>
    Ao_0_20 = 1 'NEW String values 0-20...4-20

    Ao_4_20 = 2 'Supported for ArgusTool 1.16.00

#End Region 'CURRENT
End Enum
End Namespace
