Namespace Enums
''' <summary>
''' Indicates how the user want to read data
''' </summary>
''' <remarks></remarks>
Public Enum OsiOpenMode
    ''' <summary>
    ''' None is 0, so an unset mode selects no source.
    ''' </summary>
    None
    Online
    Offline
    Demo
    History
    [Default]
    DemoFileOpened
    FileOffline
    HistoryCopied
    Metric
    StreamOfflineHistoryOffline
    StreamOfflineHistoryOnline
    StreamOnlineHistoryOffline
    StreamOnlineHistoryOnline
    Undefined
    OpenPositioning
    OpenOnline
    OpenOnlinePositioning
    [open]
    import
    new_
    OpenAsHistory
    Sequential_toPutBack
    Preview
    Review
    BingDBView
    BinFileView
    Closed
    osiOANTrend
End Enum
End Namespace
