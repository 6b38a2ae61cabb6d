Namespace Enums
''' <summary>
''' The source Of The Data Trend Copy
''' </summary>
''' <remarks></remarks>
Public Enum OsiHistorySource

    ''' <summary>
    ''' File is 0 and RAM is 1, the reverse of OsiHistoryStandardSource.
    ''' </summary>
    File
    RAM
    Permanent
    Temporary
    RamTable
    History
    Online
End Enum
End Namespace
