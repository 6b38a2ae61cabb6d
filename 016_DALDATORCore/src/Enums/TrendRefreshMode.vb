' Chooses how a new sample enters a trend; the default 0 is ScrollRight.
Namespace Enums

    Public Enum TrendRefreshMode As Integer
        ScrollRight = 0
        ReplaceSample = 1
        InsertSample = 2
    End Enum

End Namespace
