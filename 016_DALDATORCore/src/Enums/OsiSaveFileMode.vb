Namespace Enums
''' <summary>
''' OSI Save Handle Of the Data
''' </summary>
''' <remarks></remarks>
Public Enum OsiSaveFileMode

    ''' <summary>
    ''' None is 0, AutoSave is 1 and EachSample is 2, numbered by position.
    ''' </summary>
    None
    ''' <summary>
    ''' File is then not belonged to a project
    ''' </summary>
    ''' <remarks>DALDATOR.IRC.Classes.IRCFileEventArg.IsHistoryAutoSaveFileAvailable</remarks>
    AutoSave

    ''' <summary>
    ''' All recorded point are saved in Single files, each sample get a file
    ''' </summary>
    ''' <remarks></remarks>
    EachSample
    SaveSample = EachSample
    Auto = AutoSave
    Sample = EachSample
    [Single]
End Enum
End Namespace
