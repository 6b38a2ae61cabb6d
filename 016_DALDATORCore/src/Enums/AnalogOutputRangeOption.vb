' Two analog output ranges with values 0 and 1, not AnalogOutput's 1 and 2.
Namespace Enums
Public Enum AnalogOutputRangeOption

    Ao_0_20
    Ao_4_20

End Enum
End Namespace
