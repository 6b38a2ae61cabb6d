' Carries the configuration for a demo data source on top of OsiOnlineData. The constructor passes
' most display, history and save options to the base class and keeps the demo file path, sampling
' and refresh intervals, sampling mode and sleep mode in its own fields. SetOnlineData later
' copies the channel layout, Y ranges, pens, flags and tab page settings from another
' OsiOnlineData, so a demo instance can take on that source's shape. The property setters route
' through the matching Set methods, so both ways of changing a value write the same field.
Imports DALDATOR.Framework.Core.Enums
Namespace Classes
 <DebuggerNonUserCode>
 Public Class OsiDemoData
  Inherits OsiOnlineData
#Region " Attributes "
  ''' <summary>
  ''' These fields are Friend, so code elsewhere in the assembly can read and write them directly
  ''' without going through the Set methods below.
  ''' </summary>
  Friend _demoFullFilename As String
  Friend _refreshInterval As Integer
  Friend _samplingInterval As Integer
  Friend _samplingMode As OsiSamplingMode
  Friend _sleepMode As SleepMode
#End Region

#Region " Constructor "
  ''' <summary>
  ''' Only demoFullFilename is required. Without other arguments the sampling interval is 10, the
  ''' refresh interval is 100, the sampling mode is SpreadSample and the sleep mode is
  ''' MicrosoftSleep.
  ''' </summary>
  Public Sub New(demoFullFilename As String,
                 Optional samplingInterval As Integer = 10,
                 Optional sleepMode As SleepMode = SleepMode.MicrosoftSleep,
                 Optional rangeXinterval As Double = 10000,
                 Optional refreshInterval As Integer = 100,
                 Optional pointHistoryInterval As Double = 0,
                 Optional samplingMode As OsiSamplingMode = OsiSamplingMode.SpreadSample,
                 Optional saveFullFilename As String = Nothing,
                 Optional saveFileInterval As Integer = 0,
                 Optional pointMarked As Boolean = False,
                 Optional pointTotalClipVisible As Boolean = False,
                 Optional tabpageSettings As OsiTabpageSettings = Nothing,
                 Optional historySettings As OsiTabpageSettings = Nothing,
                 Optional historyStandardSource As OsiHistoryStandardSource = OsiHistoryStandardSource.Auto,
                 Optional rangeXgridCount As Integer = 3,
                 Optional rangeXgridHistoryBoardCount As Integer = Integer.MaxValue,
                 Optional rangeXdisplayFormat As String = "{time}/{date}/{sw}",
                 Optional rangeXzoomMinDiff As Integer = 1000)
   ' The first base argument is 0 and several others are Nothing. SetOnlineData later overwrites
   ' _channelCount, the Y range, name and unit arrays and the pen array, and that is how a demo
   ' instance gets its channel layout.
   MyBase.New(0, rangeXinterval, Nothing, Nothing, Nothing, Nothing, Nothing, pointHistoryInterval, saveFullFilename, saveFileInterval, pointMarked, pointTotalClipVisible, tabpageSettings, historySettings, historyStandardSource, Nothing, rangeXgridCount, rangeXgridHistoryBoardCount, rangeXdisplayFormat, rangeXzoomMinDiff)
   Me._refreshInterval = refreshInterval
   Me._demoFullFilename = demoFullFilename
   Me._samplingInterval = samplingInterval
   Me._samplingMode = samplingMode
   Me._sleepMode = sleepMode
  End Sub
#End Region

#Region " Public Methods "
  ''' <summary>
  ''' Overwrites the base state with onlineData's channel count, ranges, names, units, pens, flags,
  ''' sample count and display settings. The demo fields set in the constructor are left as they
  ''' are. onlineData must not be Nothing, because its members are read without a check.
  ''' </summary>
  Public Sub SetOnlineData(onlineData As OsiOnlineData)
   Me._channelCount = onlineData.ChannelCount
   Me._rangeXinterval = onlineData.RangeXinterval
   Me._rangeYarray = onlineData.RangeYarray
   Me._rangeYnameArray = onlineData.RangeYnamearray
   Me._rangeYunitArray = onlineData.RangeYunitarray
   Me._penArray = onlineData.PenArray
   Me._uniqueArray = onlineData.UniqueArray
   Me._sampleCount = onlineData.SampleCount
   Me._pointMarked = onlineData.PointMarked
   Me._tabpageSettings = onlineData.TabpageSettings
   Me._saveFullFilename = onlineData.SaveFullFilename
   Me._rangeXgridHistoryBoardCount = onlineData.RangeXgridHistoryBoardCount
   Me._rangeXgridCount = onlineData.RangeXgridCount
   Me._historyTabpageSettings = onlineData.HistoryTabpageSettings
   Me._flagArray = onlineData.FlagArray
   Me._rangeXdisplayFormat = onlineData.RangeXdisplayFormat
   Me._rangeXzoomMinDiff = onlineData.RangeXzoomMinDiff
  End Sub
  ''' <summary>
  ''' No range check is made here, so zero or negative values are stored as given.
  ''' </summary>
  Public Sub SetRefreshInterval(value As Integer)
   Me._refreshInterval = value
  End Sub
  Public Sub SetSleepMode(value As SleepMode)
   Me._sleepMode = value
  End Sub
  Public Sub SetSamplingInterval(value As Integer)
   Me._samplingInterval = value
  End Sub
#End Region

#Region " Properties "
  Public ReadOnly Property DemoFullFilename As String
   <DebuggerNonUserCode> Get
    Return Me._demoFullFilename
   End Get
  End Property
  Public ReadOnly Property SamplingMode As OsiSamplingMode
   <DebuggerNonUserCode> Get
    Return Me._samplingMode
   End Get
  End Property

  ''' <summary>
  ''' The setter goes through SetSamplingInterval, so that method is the one place where a reaction
  ''' to a change would take effect for both routes.
  ''' </summary>
  Public Property SamplingInterval As Integer
   <DebuggerNonUserCode> Get
    Return Me._samplingInterval
   End Get
   Set(value As Integer)
    Me.SetSamplingInterval(value)
   End Set
  End Property
  ''' <summary>
  ''' The setter works the same way as SamplingInterval's and goes through SetRefreshInterval.
  ''' </summary>
  Public Property RefreshInterval As Integer
   <DebuggerNonUserCode> Get
    Return Me._refreshInterval
   End Get
   Set(value As Integer)
    Me.SetRefreshInterval(value)
   End Set
  End Property
  Public Property SleepMode As SleepMode
   <DebuggerNonUserCode> Get
    Return Me._sleepMode
   End Get
   Set(value As SleepMode)
    Me.SetSleepMode(value)
   End Set
  End Property
#End Region

 End Class

End Namespace
