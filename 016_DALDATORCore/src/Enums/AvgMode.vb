Namespace Enums
''' <summary>
''' The values are not contiguous: 1 and 2, then 5 to 30 in steps of five, plus 11.
''' </summary>
Public Enum AvgMode
    SamplingInterval = 1 'AvgRate

    DisplayInterval = 2 'Frame mode




    Standard11nd = 11
    Filter05nd = 5
    Filter10nd = 10
    Filter15nd = 15
    Filter20nd = 20
    Filter25nd = 25
    Filter30nd = 30
End Enum
End Namespace
