' Selects a trend channel property; values run from 10 to 13, so the default 0 matches no member.
Namespace Enums

    Public Enum TrendChannelProperty As Integer
        Groups = 10
        Index = 11
        Name = 12
        ByteArray = 13
    End Enum

End Namespace
