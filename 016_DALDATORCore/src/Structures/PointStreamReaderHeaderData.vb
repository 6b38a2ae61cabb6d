' Holds a point stream reader's header as public fields: a file name, channel and sample counts, a
' start and end date, and several arrays.
Namespace Structures

    Public Structure PointStreamReaderHeaderData
        Public OfflineFullFilename As String
        Public ChannelCount As Integer
        Public SampleCount As Integer
        Public StartDate As DateTime
        Public EndDate As DateTime
        ''' <summary>
        ''' Copying this structure copies only the array references, so every copy shares the same
        ''' array contents.
        ''' </summary>
        Public RangeYarray As RangeF()
        Public RangeYunitArray As String()
        Public RangeYnameArray As String()
        Public PenArray As System.Drawing.Pen()
        Public UniqueArray As DALDATOR.Core.Enums.UniqueState()
        Public flagArray As DALDATOR.Core.Classes.OsiFlagData()()
    End Structure

End Namespace
