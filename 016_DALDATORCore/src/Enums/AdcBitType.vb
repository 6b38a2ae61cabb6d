Namespace Enums
''' <summary>
''' Bit depth settings of AD Converter
''' </summary>
''' <remarks></remarks>
Public Enum AdcBitType

    ''' <summary>
    ''' 12 bits resolution (2^12-1 Colors)
    ''' </summary>
    ''' <remarks></remarks>
    x12Bit = 2 ^ 12 - 1

    ''' <summary>
    ''' 16 Bits resolution (2^16-1 Colors)
    ''' </summary>
    ''' <remarks></remarks>
    x16Bit = 2 ^ 16 - 1

End Enum

End Namespace
