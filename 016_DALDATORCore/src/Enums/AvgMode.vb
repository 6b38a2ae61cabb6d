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

    ''' <summary>
    ''' AvgBuilder averages AMnormal and AMtimed over its own time window; every other mode goes to
    ''' DALDATORFilterClass as the filter order of the same value, and a value that is no filter
    ''' order gets the plain 12-sample moving mean (Standard11nd).
    ''' </summary>
    AMnormal = 100
    AMtimed = 101
    AMx = 102
    AMsin = 103
    AMlog = 104
    AMexp = 105
    AMt90 = 106
    AMfast = 107
    AMdefault = Standard11nd
    Moving = Standard11nd
    FIFO = Standard11nd
    Mean = Standard11nd
End Enum
End Namespace
