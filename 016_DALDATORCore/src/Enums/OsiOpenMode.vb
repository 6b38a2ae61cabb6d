Namespace Enums
''' <summary>
''' Indicates how the user want to read data
''' </summary>
''' <remarks>The explorer's history reload names the modes an Osi control opens with as FileOffline
''' (= Offline, a file: it is read again), StreamOfflineHistoryOnline (= History, a history view:
''' refreshed) and StreamOnlineHistoryOnline (= Online, a stream: its history is copied).</remarks>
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
    FileOffline = Offline
    HistoryCopied = 8
    Metric
    StreamOfflineHistoryOffline
    StreamOfflineHistoryOnline = History
    StreamOnlineHistoryOffline = 12
    StreamOnlineHistoryOnline = Online
    Undefined = 14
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
