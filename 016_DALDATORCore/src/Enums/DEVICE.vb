' Device selector whose values are mostly taken from Devices, so a DEVICE and a Devices member
' with the same number convert into each other.
Namespace Enums
Public Enum DEVICE
    None
#Region "Infrared Camera"


#Region "OLD"
    xxx12er = 10


    ISR6 = Devices.ISR6
    ''' <summary>
    ''' 26 is written out here, and it equals Devices.IS6_IGA6.
    ''' </summary>
    IS6 = 26
    IGA_320_23 = Devices.IGA_320µ23
    IS_IGA_320 = Devices.IS_IGA_320
#End Region 'OLD

    PI6000 = Devices.PI6000
    PI6000N = Devices.PI6000N
    ISR320 = Devices.ISR320
#Region "ANDERE"
    T_400 = Devices.T_400
#End Region 'ANDERE


    IN5_plus = Devices.IN5_IN200µ210

#End Region 'Infrared Camera

End Enum 'DEVICE
End Namespace
