' Declares reading a point stream file: opening it by full file name, reading a header, reading
' single samples by channel and sample number, and closing it. Each read call receives the
' requesting IOsiControl.
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Enums


Namespace INTERFACEs
Public Interface IPointStreamReader

    Sub OpenStreamReader(sender As DALDATOR.Core.INTERFACEs.IOsiControl, fullFilename As String)
    ''' <summary>
    ''' Results come back through ByRef parameters. VB passes a non-variable argument through a
    ''' temporary, so a value written to it is lost. flagArray is jagged, so each entry is its own
    ''' OsiFlagData array.
    ''' </summary>
    Sub ReadStreamHeader(sender As DALDATOR.Core.INTERFACEs.IOsiControl, ByRef channelCount As Integer, ByRef samplesCount As Integer, ByRef startDate As Date, ByRef endDate As Date, ByRef rangeYarray As RangeF(), ByRef rangeYunitArray As String(), ByRef rangeYnameArray As String(), ByRef penArray As Pen(), ByRef uniqueArray As UniqueState(), ByRef flagArray As OsiFlagData()(), ByRef attachedValueArray As Object())
    Sub ReadStreamSample(sender As DALDATOR.Core.INTERFACEs.IOsiControl, channelNr As Integer, sampleNr As Integer, ByRef sampleDate As Date, ByRef sampleValue As Single, ByRef attachedValueArray As Object())
    Sub CloseStreamReader()


    ReadOnly Property FileExtention As String
    ReadOnly Property FileExtentionDescription As String

End Interface
End Namespace
