' Supplies a made-up five-channel point stream to the viewer through the IPointStreamReader
' contract. The header reports five channels whose sample count is the length of one shared value
' array. Each sample read takes its value from that array, raised by ten per channel number, and
' its date from the date array kept for that channel. Sample numbers are one-based.
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.INTERFACEs
Imports System.Windows.Forms
Imports System.Drawing

Namespace Global.DALDATOR

Public Class TestFile
    Implements IPointStreamReader

    Private _Range As Core.Structures.RangeF
    Private _StartDate As Date
    ''' <summary>
    ''' A single value array is shared by all five channels; ReadStreamSample separates them by
    ''' adding ten times the channel number.
    ''' </summary>
    Private _Chx_ValueArray() As Single
    Private _Ch1_ValueDate() As Date
    Private _Ch2_ValueDate() As Date
    Private _Ch3_ValueDate() As Date
    Private _Ch4_ValueDate() As Date
    Private _Ch5_ValueDate() As Date


    Private Sub OpenStreamReader(ByVal sender As DALDATOR.Core.INTERFACEs.IOsiControl, ByVal fullFilename As String) Implements DALDATOR.Core.INTERFACEs.IPointStreamReader.OpenStreamReader

    End Sub

    Private Sub ReadStreamHeader(ByVal sender As DALDATOR.Core.INTERFACEs.IOsiControl, ByRef channelCount As Integer, ByRef samplesCount As Integer, ByRef startDate As Date, ByRef endDate As Date, ByRef rangeYarray() As Core.Structures.RangeF, ByRef rangeYunitArray() As String, ByRef rangeYnameArray() As String, ByRef penArray() As Pen, ByRef uniqueArray() As Core.Enums.UniqueState, ByRef flagArray()() As Core.Classes.OsiFlagData, ByRef attachedValueArray() As Object) Implements DALDATOR.Core.INTERFACEs.IPointStreamReader.ReadStreamHeader

        channelCount = 5

        samplesCount = _Chx_ValueArray.Length

        startDate = _StartDate

        ' The end date is the last date of channel 5. If the value array is empty, samplesCount is
        ' zero, this index becomes -1, and the read throws.
        endDate = _Ch5_ValueDate(samplesCount - 1)
        ' Every channel is given the same Y range.
        rangeYarray = {_Range, _Range, _Range, _Range, _Range}

    End Sub

    Private Sub ReadStreamSample(ByVal sender As DALDATOR.Core.INTERFACEs.IOsiControl, ByVal channelNr As Integer, ByVal sampleNr As Integer, ByRef sampleDate As Date, ByRef sampleValue As Single, ByRef attachedValueArray() As Object) Implements DALDATOR.Core.INTERFACEs.IPointStreamReader.ReadStreamSample
        ' sampleNr is one-based. For example, sample 1 of channel 3 with a stored value of 2.5
        ' gives 2.5 + 30 = 32.5.
        sampleValue = _Chx_ValueArray(sampleNr - 1) + 10 * channelNr

        ' A channel number outside 1 to 5 matches no case and leaves sampleDate as the caller
        ' passed it.
        Select Case channelNr
            Case 1
                sampleDate = _Ch1_ValueDate(sampleNr - 1)
            Case 2
                sampleDate = _Ch2_ValueDate(sampleNr - 1)
            Case 3
                sampleDate = _Ch3_ValueDate(sampleNr - 1)
            Case 4
                sampleDate = _Ch4_ValueDate(sampleNr - 1)
            Case 5
                sampleDate = _Ch5_ValueDate(sampleNr - 1)
        End Select
    End Sub

    Private Sub CloseStreamReader() Implements DALDATOR.Core.INTERFACEs.IPointStreamReader.CloseStreamReader
    End Sub

    Private ReadOnly Property FileExtention() As String Implements DALDATOR.Core.INTERFACEs.IPointStreamReader.FileExtention
        Get
            Return ".testFile"
        End Get
    End Property

    Private ReadOnly Property FileExtentionDescription() As String Implements DALDATOR.Core.INTERFACEs.IPointStreamReader.FileExtentionDescription
        Get
            Return "Test File for viewer control"
        End Get
    End Property
End Class
End Namespace
