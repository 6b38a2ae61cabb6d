' IEEE 1394 bus variants: IEEE_1394 is 0 and IEEE_1394b is 1.
Namespace Enums
Public Enum IEEE
    IEEE_1394
    '
    ' Zusammenfassung:
    '     IEEE_1394b
    IEEE_1394b
End Enum
End Namespace
