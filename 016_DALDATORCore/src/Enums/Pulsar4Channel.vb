Namespace Enums
''' <summary>
''' Channel kinds of a four-channel pyrometer: ratio, grey and the factor channel.
''' </summary>
Public Enum Pulsar4Channel
    RT
    GT
    FF
End Enum
End Namespace
