' Combinable flags in which each member after None is a distinct single bit, from 1 << 0 up to 1
' << 30.
Namespace Enums
Public Enum FLAGs
    None = 0
    F1 = 1
    F2 = 1 << 1
    F3 = 1 << 2
    F4 = 1 << 3
    F5 = 1 << 4
    F6 = 1 << 5
    F7 = 1 << 6
    F8 = 1 << 7
    F9 = 1 << 8
    F10 = 1 << 9
    F11 = 1 << 10
    F12 = 1 << 11
    F13 = 1 << 12
    F14 = 1 << 13
    F15 = 1 << 14
    F16 = 1 << 15
    F17 = 1 << 16
    F18 = 1 << 17
    F19 = 1 << 18
    F20 = 1 << 19
    F21 = 1 << 20
    F22 = 1 << 21
    F23 = 1 << 22
    F24 = 1 << 23
    F25 = 1 << 24
    F26 = 1 << 25
    F27 = 1 << 26
    F28 = 1 << 27
    F39 = 1 << 28
    F30 = 1 << 29
    ''' <summary>
    ''' 1 &lt;&lt; 30 is 1,073,741,824, the highest bit an Integer enum holds below the sign bit.
    ''' </summary>
    F31 = 1 << 30
End Enum
End Namespace
