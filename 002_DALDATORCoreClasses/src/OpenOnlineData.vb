' Gives the online data type a public class that adds no state or behaviour of its own. Its one
' constructor hands every argument, in the same order, to OsiOnlineData.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Collections
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Extensions
Imports DALDATOR.Core.Structures

Public Class OpenOnlineData
    Inherits OsiOnlineData

    ''' <summary>
    ''' Only channelCount, rangeXinterval and rangeYarray are required. Visual Basic fills omitted
    ''' optional arguments from the signature of the method actually called. So a caller that omits
    ''' them gets the defaults declared here (grid count 3, history board count Integer.MaxValue,
    ''' format "{time}/{date}/{sw}", zoom difference 1000, HistoryOnlineLoaded), whatever the base
    ''' declares.
    ''' </summary>
    Sub New(ByVal channelCount As Integer, _
            ByVal rangeXinterval As Integer, _
            ByVal rangeYarray() As RangeF, _
            Optional ByVal rangeYunitArray() As String = Nothing, _
            Optional ByVal rangeYnameArray() As String = Nothing, _
            Optional ByVal penArray() As Pen = Nothing, _
            Optional ByVal uniqueArray() As UniqueState = Nothing, _
            Optional ByVal pointHistoryInterval As Integer = 0, _
            Optional ByVal saveFullFilename As String = Nothing, _
            Optional ByVal saveFileInterval As Integer = 0, _
            Optional ByVal pointMarked As Boolean = False, _
            Optional ByVal pointTotalClipVisible As Boolean = False, _
            Optional ByVal onlineTabpageSettings As OsiTabpageSettings = Nothing, _
            Optional ByVal historyTabpageSettings As OsiTabpageSettings = Nothing, _
            Optional ByVal historyStandardSource As OsiHistoryStandardSource = OsiHistoryStandardSource.HistoryOnlineLoaded, _
            Optional ByVal flagArray()() As OsiFlagData = Nothing, _
            Optional ByVal rangeXgridCount As Integer = 3, _
            Optional ByVal rangeXgridHistoryBoardCount As Integer = Integer.MaxValue, _
            Optional ByVal rangeXdisplayFormat As String = "{time}/{date}/{sw}", _
            Optional ByVal rangeXzoomMinDiff As Integer = 1000)
        ' Arguments go by position, so the base constructor's parameter order must match this list
        ' exactly. Otherwise values of the same type, such as the Integer intervals, would be
        ' silently swapped.
        MyBase.New(channelCount, _
                   rangeXinterval, _
                   rangeYarray, _
                   rangeYunitArray, _
                   rangeYnameArray, _
                   penArray, _
                   uniqueArray, _
                   pointHistoryInterval, _
                   saveFullFilename, _
                   saveFileInterval, _
                   pointMarked, _
                   pointTotalClipVisible, _
                   onlineTabpageSettings, _
                   historyTabpageSettings, _
                   historyStandardSource, _
                   flagArray, _
                   rangeXgridCount, _
                   rangeXgridHistoryBoardCount, _
                   rangeXdisplayFormat, _
                   rangeXzoomMinDiff)

    End Sub

End Class
