Namespace Enums
''' <summary>
''' Indicates how the user want to read data
''' </summary>
''' <remarks>The explorer's history reload names the modes an Osi control opens with as FileOffline
''' (= Offline, a file: it is read again), StreamOfflineHistoryOnline (= History, a history view:
''' refreshed) and StreamOnlineHistoryOnline (= Online, a stream: its history is copied).
''' The viewers report only None, Online, Offline, History and Demo (the demo viewer as
''' DemoFileOpened); names that other code reads for these same modes are aliases of them.</remarks>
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
    DemoFileOpened = Demo
    FileOffline = Offline
    HistoryCopied = 8
    Metric
    StreamOfflineHistoryOffline
    StreamOfflineHistoryOnline = History
    StreamOnlineHistoryOffline = 12
    StreamOnlineHistoryOnline = Online
    Undefined = 14
    OpenPositioning = History
    OpenOnline = Online
    OpenOnlinePositioning = Demo
    [open] = Offline
    import = 19
    new_
    OpenAsHistory = History
    Sequential_toPutBack = 22
    Preview = Online
    Review = Demo
    BingDBView = History
    BinFileView = Offline
    Closed = 27
    osiOANTrend
End Enum
End Namespace
