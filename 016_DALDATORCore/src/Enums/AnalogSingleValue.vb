' Three fixed analog output levels named in mA, numbered 0 to 2.
Namespace Enums
Public Enum AnalogSingleValue

    Ao_00mA
    Ao_04mA
    Ao_20mA
End Enum
End Namespace
