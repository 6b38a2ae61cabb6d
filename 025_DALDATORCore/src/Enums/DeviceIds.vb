Namespace Enums
''' <summary>
''' Device IDs (the first two digits of the "ve" answer) of the LUMA controllers, which address
''' their sensors with a two-digit prefix. 45 is the ID the parameter classes treat as the LUMA45
''' master; LUMA and LUMA40S take IDs that the Devices table leaves free.
''' </summary>
Public Enum ControlerDevices
    LUMA45 = 45
    LUMA = 46
    LUMA40S = 41
End Enum

''' <summary>
''' Device IDs named by number, as the parameter classes compare them.
''' </summary>
Public Enum DeviceIDS
    Number_95_IGA_AF_Adjustable_Spot_Flame = 95
End Enum
End Namespace

Namespace Enums
''' <summary>
''' Device IDs of the device families the device image and the PI/DA checks tell apart, joined to
''' the Devices table of the base library.
''' </summary>
Public Enum E_daldator_ID
    p12 = Core.Enums.Devices.IS12_IGA12
    p12a = Core.Enums.Devices.ISR12_IGAR12
    p140 = Core.Enums.Devices.IS140_IGA140
    p140_2step = Core.Enums.Devices.ISR140_IGAR140
    p4 = Core.Enums.Devices.Pulsar4Simple
    p4a = Core.Enums.Devices.Pulsar4advanced
    p561 = Core.Enums.Devices.Series_600_MasterStation
    DA6000 = Core.Enums.Devices.DA6000
    PI6000 = Core.Enums.Devices.PI6000
    PI6000N = Core.Enums.Devices.PI6000N
End Enum
End Namespace

Namespace Classes
''' <summary>
''' Device ID of the IGR/IGA family that has the "ut" compensation; an ID the Devices table
''' leaves free.
''' </summary>
Public Enum EDeviceID
    _IGR_IGA = 96
End Enum
End Namespace
