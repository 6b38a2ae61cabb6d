' Copy scope of trend, table or both (0 to 2), with alias names for each.
Namespace Enums
Public Enum PointStreamTrendCopyClipTarget
    [justTrend]
    [justTable]
    TrendAndTable
    Trend = justTrend
    Table = justTable
    ViewControl = TrendAndTable
    [Print] = TrendAndTable
End Enum
End Namespace
