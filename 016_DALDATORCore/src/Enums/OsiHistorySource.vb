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
    ''' <summary>The online control's RAM table: the same source as RAM (015 copies a RAM history under this name).</summary>
    RamTable = RAM
    History = 5
    Online
End Enum
End Namespace
