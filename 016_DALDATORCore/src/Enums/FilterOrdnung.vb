Namespace Enums
''' <summary>
''' Filterordnung, Filtertyp
''' </summary>
''' <remarks></remarks>
Public Enum FilterOrdnung
    ''' <summary>
    ''' None is -1, so a zeroed field matches no member and is not None.
    ''' </summary>
    None = -1 'was missing in Prev Lib Version
    ''' <summary>
    ''' Each value equals the number in its name.
    ''' </summary>
    Filter11Stnrd = 11
    Filter01nd = 1
    Filter02nd = 2
    Filter03nd = 3
    Filter04nd = 4
    Filter05nd = 5
    Filter10nd = 10
    Filter15nd = 15
    Filter20nd = 20
    Filter25nd = 25
    Filter30nd = 30
End Enum
End Namespace
