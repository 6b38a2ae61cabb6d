' Describes a recording read back from a file or taken from a control: the channel layout through
' OsiOpenData, plus sample count, start and end dates and the file name. Constructors either read
' a PointStreamReaderHeaderData, take a control's first channel, copy another instance property by
' property, or take every value explicitly; each stores count, dates and name in the fields here.
' Once a control with channels is attached, StartDate and EndDate follow that control's first
' channel instead of the stored fields. SampleCount returns the stored count in every case.
Imports DALDATOR.Core.Configuration
Imports DALDATOR.Core.Classes.TabpageSettings
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Instances
Imports DALDATOR.Core.Structures

Namespace Classes
''' <summary>
''' Die OsiOfflineDataItem Klasse ist für die Verwaltung von allen Offline Daten der Offlinedatei zuständig.
''' </summary>
''' <remarks></remarks>
<System.Diagnostics.DebuggerNonUserCode()> _
Public Class OsiOfflineData
    Inherits OsiOpenData

#Region "Fields"
    'Default values
    Friend _StartDate As Date
    ''' <summary>
    ''' Fallback for EndDate when no control with channels is attached. Subclasses also write it
    ''' directly.
    ''' </summary>
    Friend _EndDate As Date
    ''' <summary>
    ''' Name of the file this data belongs to; it stays null for constructors that are given none.
    ''' </summary>
    Friend _offlineFullFilename As String
#End Region

#Region "Constructors"
    Sub New()
        ' Clip visibility starts as True here; most other constructors set it the same way.
        _pointTotalClipVisible = True
    End Sub

    Sub New(ByVal fullfilename As String, ByVal tabpageSettings As OsiTabpageSettings)
        _offlineFullFilename = fullfilename
        Me.TabpageSettings = tabpageSettings
        _pointTotalClipVisible = True
    End Sub

    ''' <summary>
    ''' Initializes... Do not use this one for a OsiOnlineData object! Use AttachOnline instead alernative constructor!
    ''' PointStreamReaderHeaderData can be found in Pointstream_History/ReadOfflineData/OnReadHeader(...)
    ''' </summary>
    ''' <remarks>Hot Swap total points informations are not available!!!</remarks>
    Sub New(ByVal osiControl As IOsiControl, ByVal startDate As Date, ByVal endDate As Date, ByVal tabpageSettings As OsiTabpageSettings, ByVal flagData As OsiFlagCollection)
        ' Sample count is channel 0's point count, or 0 for a control without channels.
        MyBase.New(osiControl)
        _sampleCount = 0
        If osiControl.OsiChannelCount > 0 Then
            _sampleCount = osiControl.OsiChannel(0).PointCount
        End If

        _StartDate = startDate
        _EndDate = endDate
        ' The file name is taken over from the control's current offline data, if it has one.
        If osiControl.OfflineData IsNot Nothing Then
            _offlineFullFilename = osiControl.OfflineData.OfflineFullFilename
        End If

        _tabpageSettings = tabpageSettings
        _pointTotalClipVisible = True
    End Sub

    ''' <summary>
    ''' Initializes... Do not use this one for a OsiOnlineData object! Use AttachOnline instead alernative constructor!
    ''' PointStreamReaderHeaderData can be found in Pointstream_History/ReadOfflineData/OnReadHeader(...)
    ''' </summary>
    ''' <param name="fullfilename"></param>
    ''' <param name="headerData"></param>
    ''' <param name="tabpageSettings"></param>
    ''' <param name="flagData"></param>
    ''' <remarks>Hot Swap total points informations are available if flagData contains flags which are mark unique.</remarks>
    Sub New(ByVal fullfilename As String, _
            ByVal headerData As PointStreamReaderHeaderData, _
            ByVal tabpageSettings As OsiTabpageSettings, _
            ByVal flagData As OsiFlagCollection)

        ' Following the order used by OsiOnlineData, the literal arguments fill the point-marked,
        ' clip-visible, grid count, history board count, display format and zoom minimum slots.
        ' Clip visibility is set back to True below.
        MyBase.New(headerData.ChannelCount, _
                   headerData.RangeYarray, _
                   headerData.RangeYunitArray, _
                   headerData.RangeYnameArray, _
                   headerData.PenArray, _
                   headerData.UniqueArray, _
                   headerData.SampleCount, _
                   False, _
                   False, _
                   tabpageSettings, _
                   headerData.flagArray, _
                   0, _
                   1, _
                   "{time}/{date}/{sw}", _
                   1000)
        ' Count, dates and file name are read from the header, not from any control.
        _sampleCount = headerData.SampleCount
        _StartDate = headerData.StartDate
        _EndDate = headerData.EndDate
        _offlineFullFilename = headerData.OfflineFullFilename
        _pointTotalClipVisible = True
    End Sub

    Sub New(ByVal offlineData As OsiOfflineData)
        ' Reads through the source's properties. A source attached to a control therefore passes
        ' that control's current start and end dates, and subclass overrides decide the count and
        ' dates that are copied.
        Me.New(offlineData.OfflineFullFilename, _
               offlineData.ChannelCount, _
               offlineData.SampleCount, _
               offlineData.StartDate, _
               offlineData.EndDate, _
               offlineData.RangeYarray, _
               offlineData.RangeYunitarray, _
               offlineData.RangeYnamearray, _
               offlineData.PenArray, _
               offlineData.UniqueArray, _
               offlineData.PointMarked, _
               offlineData.PointTotalClipVisible, _
               offlineData.TabpageSettings, _
               offlineData.FlagArray, _
               offlineData.RangeXgridCount, _
               offlineData.RangeXdisplayFormat, _
               offlineData.RangeXzoomMinDiff)
    End Sub

    ''' <summary>
    ''' Optional values default to three grid lines, the "{time}/{date}/{sw}" format and 1000 as the
    ''' zoom minimum.
    ''' </summary>
    Sub New(ByVal offlineFullFilename As String, _
            ByVal channelCount As Integer, _
            ByVal sampleCount As Integer, _
            ByVal startDate As Date, _
            ByVal endDate As Date, _
            ByVal rangeYarray() As RangeF, _
            Optional ByVal rangeYunitArray() As String = Nothing, _
            Optional ByVal rangeYnameArray() As String = Nothing, _
            Optional ByVal penArray() As System.Drawing.Pen = Nothing, _
            Optional ByVal uniqueArray() As UniqueState = Nothing, _
            Optional ByVal pointMarked As Boolean = False, _
            Optional ByVal pointTotalClipVisible As Boolean = True, _
            Optional ByVal tabpageSettings As OsiTabpageSettings = Nothing, _
            Optional ByVal flagArray()() As OsiFlagData = Nothing, _
            Optional ByVal rangeXgridCount As Integer = 3, _
            Optional ByVal rangeXdisplayFormat As String = "{time}/{date}/{sw}", _
            Optional ByVal rangeXzoomMinDiff As Integer = 1000)
        ' The history board count is fixed at 1 for data built this way.
        MyBase.New(channelCount, _
                   rangeyarray, _
                   rangeyunitarray, _
                   rangeynamearray, _
                   penArray, _
                   uniqueArray, _
                   sampleCount, _
                   pointMarked, _
                   pointTotalClipVisible, _
                   tabpageSettings, _
                   flagArray, _
                   rangeXgridCount, _
                   1, _
                   rangeXdisplayFormat, _
                   rangeXzoomMinDiff)
        _sampleCount = sampleCount
        _StartDate = startDate
        _EndDate = endDate
        _offlineFullFilename = offlineFullFilename
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Gets the start date.
    ''' </summary>
    Public Overridable ReadOnly Property StartDate() As Date
        Get
            ' With a control holding at least one channel, the start is channel 0's start date
            ' base rather than the stored date.
            If _osiControl IsNot Nothing AndAlso _
               _osiControl.OsiChannelCount > 0 Then
                Return _osiControl.OsiChannel(0).RangeXstartDatebase
            End If
            Return _StartDate
        End Get
    End Property

    ''' <summary>
    ''' Gets the end date.
    ''' </summary>
    Public Overridable ReadOnly Property EndDate() As Date
        Get
            If _osiControl IsNot Nothing AndAlso _
               _osiControl.OsiChannelCount > 0 Then
                ' The end is the start plus channel 0's X range width in milliseconds; a width of
                ' 60000 puts it one minute after the start. It goes through the overridable
                ' StartDate.
                Return StartDate.AddMilliseconds(_osiControl.OsiChannel(0).RangeX.Diff)
            End If
            Return _EndDate
        End Get
    End Property

    ''' <summary>
    ''' Returns the current sample count.
    ''' </summary>    
    Public Overrides ReadOnly Property SampleCount() As Integer
        Get
            ' Returns the stored count only; no attached control is consulted.
            Return _sampleCount
        End Get        
    End Property

    ''' <summary>
    ''' OfflineFullFilename
    ''' </summary>
    Public ReadOnly Property OfflineFullFilename As String
        Get
            Return _offlineFullFilename
        End Get
    End Property
#End Region

End Class
End Namespace
