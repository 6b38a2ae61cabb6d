' OsiOnlineData configures a live view: the X interval, an optional slower history interval, the
' save file name and interval, the history tab settings and the preferred history source, while
' the channel layout goes to OsiOpenData. Its constructor checks the history interval against the
' X interval. SaveFileMode derives the save behaviour from the file name and interval, and that
' mode limits what the SaveFileInterval setter accepts. OsiDemoData extends it for a demo stream
' with a file name, sampling and refresh intervals and a sleep mode; it starts with no channels
' and gets its layout later through SetOnlineData. Disposing an online data passes its history tab
' settings to OsiTabpageSettings.Delete.
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.Configuration
Imports DALDATOR.Core.Classes.TabpageSettings
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Instances
Imports DALDATOR.Core.Structures
Imports System.IO

Namespace Classes
''' <summary>
''' Die OsiOnlineDataItem Klasse ist für das Erstellen der Onlineansicht erfordelich. 
''' </summary>
''' <remarks></remarks>
<System.Diagnostics.DebuggerNonUserCode()> _
Public Class OsiOnlineData
    Inherits OsiOpenData

#Region "Fields"
    ''' <summary>
    ''' RangeXinterval default value
    ''' </summary>
    Friend _rangeXinterval As Double
    ''' <summary>
    ''' 0 means there is no separate history interval. Any other value stored by the constructor is
    ''' greater than _rangeXinterval.
    ''' </summary>
    Friend _pointHistoryInterval As Double
    ''' <summary>
    ''' Null or empty makes SaveFileMode report None.
    ''' </summary>
    Friend _saveFullFilename As String
    ''' <summary>
    ''' Passed to OsiTabpageSettings.Delete when this object is disposed; history objects built from
    ''' it take copies.
    ''' </summary>
    Friend _historyTabpageSettings As OsiTabpageSettings
    ''' <summary>
    ''' With a file name set, 0 or less means each sample is saved and a positive value selects auto
    ''' save.
    ''' </summary>
    Friend _saveFileInterval As Integer
    ''' <summary>
    ''' Constant to disable auto save functionality. Pass this value to SaveFileInterval prop to disable.
    ''' </summary>
    Public Const ConstDisableAutoSaveValue As Integer = 0
    Friend _historyStandardSource As OsiHistoryStandardSource
#End Region

#Region "Constructors"
    Sub New(ByVal channelCount As Integer, _
            ByVal rangeXinterval As Double, _
            ByVal rangeYarray() As RangeF, _
            Optional ByVal rangeYunitArray() As String = Nothing, _
            Optional ByVal rangeYnameArray() As String = Nothing, _
            Optional ByVal penArray() As System.Drawing.Pen = Nothing, _
            Optional ByVal uniqueArray() As UniqueState = Nothing, _
            Optional ByVal pointHistoryInterval As Double = Nothing, _
            Optional ByVal saveFullFilename As String = Nothing, _
            Optional ByVal saveFileInterval As Integer = Nothing, _
            Optional ByVal pointMarked As Boolean = Nothing, _
            Optional ByVal pointTotalClipVisible As Boolean = Nothing, _
            Optional ByVal onlineTabpageSettings As OsiTabpageSettings = Nothing, _
            Optional ByVal historyTabpageSettings As OsiTabpageSettings = Nothing, _
            Optional ByVal historyStandardSource As OsiHistoryStandardSource = OsiHistoryStandardSource.Auto, _
            Optional ByVal flagArray()() As OsiFlagData = Nothing, _
            Optional ByVal rangeXgridCount As Integer = 3, _
            Optional ByVal rangeXgridHistoryBoardCount As Integer = Integer.MaxValue, _
            Optional ByVal rangeXdisplayFormat As String = "{time}/{date}/{sw}", _
            Optional ByVal rangeXzoomMinDiff As Integer = 1000)

        ' Sample count starts at 0, because Nothing for an Integer is 0.
        MyBase.New(channelCount, rangeYarray, rangeYunitArray, rangeYnameArray, penArray, uniqueArray, Nothing, pointMarked, pointTotalClipVisible, onlineTabpageSettings, flagArray, rangeXgridCount, rangeXgridHistoryBoardCount, rangeXdisplayFormat, rangeXzoomMinDiff)
        ' Nothing for a Double is 0, so this check runs only when a history interval is given. An
        ' interval equal to the X interval means no separate history and is reset to 0, and a
        ' smaller one (including a negative one) throws. With rangeXinterval 10000: 10000 becomes
        ' 0, 5000 throws and 20000 is kept.
        If pointHistoryInterval <> Nothing Then
            If pointHistoryInterval = rangeXinterval Then
                pointHistoryInterval = Nothing
            ElseIf pointHistoryInterval < rangeXinterval Then
                Throw New System.ArgumentException(String.Format("{0} must be greater than {1}", _
                                                                 NameOf(pointHistoryInterval), _
                                                                 NameOf(rangeXinterval)))
            End If
        End If

        _rangeXinterval = rangeXinterval
        _pointHistoryInterval = pointHistoryInterval
        _saveFullFilename = saveFullFilename
        ' Stored without copying; Dispose later deletes this instance.
        _historyTabpageSettings = historyTabpageSettings
        _saveFileInterval = saveFileInterval
        _historyStandardSource = historyStandardSource
    End Sub

    Sub New(ByVal demoStream As IPointStreamDemo)
        ' Builds the online setup of a demo stream from two sources. The channel count, ranges,
        ' pens, unique states and flags come from its offline data; the intervals, save settings
        ' and tab settings come from its demo data.
        Me.New(demoStream.OfflineData.ChannelCount, _
           demoStream.DemoData.RangeXinterval, _
           demoStream.OfflineData.RangeYarray, _
           demoStream.OfflineData.RangeYunitarray, _
           demoStream.OfflineData.RangeYnamearray, _
           demoStream.OfflineData.PenArray, _
           demoStream.OfflineData.UniqueArray, _
           demoStream.DemoData.PointHistoryInterval, _
           demoStream.DemoData.SaveFullFilename, _
           demoStream.DemoData.SaveFileInterval, _
           demoStream.DemoData.PointMarked, _
           demoStream.DemoData.PointTotalClipVisible, _
           demoStream.DemoData.TabpageSettings, _
           demoStream.DemoData.HistoryTabpageSettings, _
           demoStream.DemoData.HistoryStandardSource, _
           demoStream.OfflineData.FlagArray, _
           demoStream.DemoData.RangeXgridCount, _
           demoStream.DemoData.RangeXgridHistoryBoardCount, _
           demoStream.DemoData.RangeXdisplayFormat, _
           demoStream.DemoData.RangeXzoomMinDiff)
    End Sub
#End Region

#Region "Methods"
#Region "... Dispose"
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Deletes the history tab settings on every call, then runs the base dispose.
        OsiTabpageSettings.Delete(_historyTabpageSettings)
        MyBase.Dispose(disposing)
    End Sub
#End Region
#Region "... SetHistorySettings"
    Public Sub SetHistorySettings(ByVal value As OsiTabpageSettings)
        ' The same instance needs no work. Any other value, Nothing included, replaces the stored
        ' reference without deleting the old settings.
        If _historyTabpageSettings Is value Then
            Exit Sub
        End If

        _historyTabpageSettings = value
        If value Is Nothing Then
            Exit Sub
        End If

    End Sub
#End Region
#Region "... SetSaveFullFilename"
    Public Sub SetSaveFullFilename(ByVal value As String)
        ' An empty or null value switches SaveFileMode to None.
        _saveFullFilename = value
    End Sub
#End Region
#End Region

#Region "Properties"
    ''' <summary>
    ''' Gets or sets the tabpage settings of the history view.
    ''' </summary>
    Public Property HistoryTabpageSettings() As OsiTabpageSettings
        Get
            Return _historyTabpageSettings
        End Get
        Set(ByVal value As OsiTabpageSettings)
            SetHistorySettings(value)
        End Set
    End Property
    ''' <summary>
    ''' The value which is the point interval by history.
    ''' </summary>    
    Public ReadOnly Property RangeXinterval As Double
        Get
            Return _rangeXinterval
        End Get
    End Property
    ''' <summary>
    ''' The full filename for to save file name.
    ''' </summary>    
    Public ReadOnly Property SaveFullFilename() As String
        Get
            Return _saveFullFilename
        End Get
    End Property
    ''' <summary>
    ''' The value which interval to get history data.
    ''' If this object is attached to synchronizing controls, the value of OsiControl.PointHistoryInterval will be returned
    ''' </summary>    
    Public ReadOnly Property PointHistoryInterval() As Double
        Get
            ' Once attached to a control, the control's own history interval takes precedence over
            ' the stored one.
            If _osiControl IsNot Nothing Then
                Return OsiControl.PointHistoryInterval
            End If
            Return _pointHistoryInterval
        End Get
    End Property
    ''' <summary>
    ''' A property to get or set the saving mode of save file. If set to 0 the each point will immediately saved
    ''' by use of this value. If setted with an positiv value , the minimum interval to save the pointstream has to be as this value.
    ''' Use the const value ConstDisableAutoSaveValue(0) to disable this effect.
    ''' </summary>
    Public Property SaveFileInterval As Integer
        <System.Diagnostics.DebuggerNonUserCode()> _
        Get
            Return _saveFileInterval
        End Get
        Set(value As Integer)
            ' Only auto save may be tuned. In auto save mode a value of 0 or below throws, because
            ' it would turn the mode into EachSample; in None or EachSample mode any value throws.
            Select Case SaveFileMode
                Case OsiSaveFileMode.AutoSave
                    If value <= 0 Then
                        Throw New InvalidOperationException("Auto save mode is running. Changing to another mode ist forbidden.")
                    End If
                    _saveFileInterval = value
                Case Else
                    Throw New Exception("Auto save mode not started. Start online grachic with auto save mode and try again later.")
            End Select
        End Set
    End Property
    ''' <summary>
    ''' Gets the current save mode. if it is available and can be set, depends completely on SaveFileInterval.
    ''' </summary>
    Public ReadOnly Property SaveFileMode As OsiSaveFileMode
        Get
            ' Without a file name nothing is saved, whatever the interval. With a name, an
            ' interval of 0 gives EachSample and 5000 gives AutoSave.
            If String.IsNullOrEmpty(SaveFullFilename) Then
                Return OsiSaveFileMode.None
            End If
            Return If(SaveFileInterval <= 0, _
                      OsiSaveFileMode.EachSample, _
                      OsiSaveFileMode.AutoSave)
        End Get
    End Property
    ''' <summary>
    ''' Gets or sets the behavior of getting history data.
    ''' </summary>
    Public Property HistoryStandardSource As OsiHistoryStandardSource
        Get
            Return _historyStandardSource
        End Get
        Set(ByVal value As OsiHistoryStandardSource)
            _historyStandardSource = value
        End Set
    End Property
#End Region

End Class

''' <summary>
''' Die DemoDataItem Klasse ist für die Verwaltung eines Demostream erfordelich. 
''' </summary>
''' <remarks></remarks>
<System.Diagnostics.DebuggerNonUserCode()> _
Public Class OsiDemoData
    Inherits OsiOnlineData

#Region "Fields"
    Friend _demoFullFilename As String
    Friend _refreshInterval As Integer
    Friend _samplingInterval As Integer
    Friend _samplingMode As OsiSamplingMode
    Friend _sleepMode As SleepMode
#End Region

#Region "Constructors"
    Sub New(ByVal demoFullFilename As String, _
            Optional ByVal samplingInterval As Integer = 10, _
            Optional ByVal sleepMode As SleepMode = Global.DALDATOR.Core.Enums.SleepMode.MicrosoftSleep, _
            Optional ByVal rangeXinterval As Double = 10000, _
            Optional ByVal refreshInterval As Integer = 100, _
            Optional ByVal pointHistoryInterval As Double = Nothing, _
            Optional ByVal samplingMode As OsiSamplingMode = OsiSamplingMode.SpreadSample, _
            Optional ByVal saveFullFilename As String = Nothing, _
            Optional ByVal saveFileInterval As Integer = Nothing, _
            Optional ByVal pointMarked As Boolean = Nothing, _
            Optional ByVal pointTotalClipVisible As Boolean = Nothing, _
            Optional ByVal tabpageSettings As OsiTabpageSettings = Nothing, _
            Optional ByVal historySettings As OsiTabpageSettings = Nothing, _
            Optional ByVal historyStandardSource As OsiHistoryStandardSource = OsiHistoryStandardSource.Auto, _
            Optional ByVal rangeXgridCount As Integer = 3, _
            Optional ByVal rangeXgridHistoryBoardCount As Integer = Integer.MaxValue, _
            Optional ByVal rangeXdisplayFormat As String = "{time}/{date}/{sw}", _
            Optional ByVal rangeXzoomMinDiff As Integer = 1000)
        ' Channel count 0 and Nothing arrays: the channel layout comes later through
        ' SetOnlineData.
        MyBase.New(0, _
                   rangeXinterval, _
                   Nothing, _
                   Nothing, _
                   Nothing, _
                   Nothing, _
                   Nothing, _
                   pointHistoryInterval, _
                   saveFullFilename, _
                   saveFileInterval, _
                   pointMarked, _
                   pointTotalClipVisible, _
                   tabpageSettings, _
                   historySettings, _
                   historyStandardSource, _
                   Nothing, _
                   rangeXgridCount, _
                   rangeXgridHistoryBoardCount, _
                   rangeXdisplayFormat, _
                   rangeXzoomMinDiff)
        _refreshInterval = refreshInterval
        _demoFullFilename = demoFullFilename
        _samplingInterval = samplingInterval
        _samplingMode = samplingMode
        _sleepMode = sleepMode
    End Sub
#End Region

#Region "Methods"
#Region "... SetOnlineData"
    ''' <summary>
    ''' Takes over layout and display settings from another online data by reference, so arrays,
    ''' pens, tab settings, history tab settings and flags are shared, not duplicated. The history
    ''' interval, save interval, history source and clip visibility keep the values given to this
    ''' object's constructor.
    ''' </summary>
    Public Sub SetOnlineData(ByVal onlineData As OsiOnlineData)
        _channelCount = onlineData.ChannelCount
        _rangeXinterval = onlineData.RangeXinterval
        _rangeYarray = onlineData.RangeYarray
        _rangeYnameArray = onlineData.RangeYnamearray
        _rangeYunitArray = onlineData.RangeYunitarray
        _penArray = onlineData.PenArray
        _uniqueArray = onlineData.UniqueArray
        _sampleCount = onlineData.SampleCount
        _pointMarked = onlineData.PointMarked
        _tabpageSettings = onlineData.TabpageSettings
        _saveFullFilename = onlineData.SaveFullFilename
        _rangeXgridHistoryBoardCount = onlineData.RangeXgridHistoryBoardCount
        _rangeXgridCount = onlineData.RangeXgridCount
        _historyTabpageSettings = onlineData.HistoryTabpageSettings
        _flagArray = onlineData.FlagArray
        _rangeXdisplayFormat = onlineData.RangeXdisplayFormat
        _rangeXzoomMinDiff = onlineData.RangeXzoomMinDiff
    End Sub
#End Region
#Region "... SetRefreshInterval"
    Public Sub SetRefreshInterval(ByVal value As Integer)
        _refreshInterval = value
    End Sub
#End Region
#Region "... SetSleepMode"
    Public Sub SetSleepMode(ByVal value As SleepMode)
        _sleepMode = value
    End Sub
#End Region
#Region "... SetSamplingInterval"
    Public Sub SetSamplingInterval(ByVal value As Integer)
        _samplingInterval = value
    End Sub
#End Region
#End Region

#Region "Properties"

    ''' <summary>
    ''' Gets the demo full filename.
    ''' </summary>
    Public ReadOnly Property DemoFullFilename() As String
        <System.Diagnostics.DebuggerNonUserCode()> _
        Get
            Return _demoFullFilename
        End Get
    End Property

    ''' <summary>
    ''' Gets the demo sampling mode.
    ''' </summary>
    Public ReadOnly Property SamplingMode() As OsiSamplingMode
        <System.Diagnostics.DebuggerNonUserCode()> _
        Get
            Return _samplingMode
        End Get
    End Property

    ''' <summary>
    ''' Gets the demo sampling interval.
    ''' </summary>
    Public Property SamplingInterval() As Integer
        <System.Diagnostics.DebuggerNonUserCode()> _
        Get
            Return _samplingInterval
        End Get
        Set(ByVal value As Integer)
            ' The setter goes through SetSamplingInterval, so the property and the method store
            ' the value the same way.
            SetSamplingInterval(value)
        End Set
    End Property

    ''' <summary>
    ''' Gets the demo refresh interval.
    ''' </summary>
    Public Property RefreshInterval() As Integer
        <System.Diagnostics.DebuggerNonUserCode()> _
        Get
            Return _refreshInterval
        End Get
        Set(ByVal value As Integer)
            SetRefreshInterval(value)
        End Set
    End Property

    ''' <summary>
    ''' Gets the demo sleep mode.
    ''' </summary>
    Public Property SleepMode() As SleepMode
        <System.Diagnostics.DebuggerNonUserCode()> _
        Get
            Return _sleepMode
        End Get
        Set(ByVal value As SleepMode)
            SetSleepMode(value)
        End Set
    End Property
#End Region
End Class
End Namespace
