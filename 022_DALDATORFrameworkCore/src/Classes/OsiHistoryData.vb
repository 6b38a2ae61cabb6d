' Declares the exception raised when history is asked of a graphic that cannot provide it. It also
' holds an OsiHistoryData class inside an #If False block, which the compiler excludes. That class
' extends OsiOfflineData and takes its history either from RAM or from a file. In the RAM case it
' snapshots a source online control through OsiRamAndPointArraysData and copies dates, sample
' count, tab page settings and flags from it. The RAM-only properties throw unless the source is
' RAM, and Dispose releases the snapshot before the base cleanup.
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Structures

Namespace Classes
 Public Class ExOsiHistoryNotSupportedException
  Inherits Exception
  ''' <summary>
  ''' The default message asks the caller to check that the graphic's online mode is set and
  ''' running. The other constructor replaces this text.
  ''' </summary>
  Public Sub New()
   MyBase.New("Current graphic does not support history. Please check that online mode for this grahic is set and running.")
  End Sub
  Public Sub New(message As String)
   MyBase.New(message)
  End Sub
 End Class

#If False Then ' OsiHistoryData is built from 016_DALDATORCore/src/Classes/OsiHistoryData.vb
 <DebuggerNonUserCode>
 Public Class OsiHistoryData
  Inherits OsiOfflineData
#Region " Attributes "
  Private _ramAndPointArrayData As Core.Structures.OsiRamAndPointArraysData
  Private _sourceOnlineControl As Core.INTERFACEs.IOsiControl
  Private _historySource As OsiHistorySource
  ''' <summary>
  ''' Starts as True and changes only through the fourth constructor or the property setter.
  ''' </summary>
  Private _deleteHistoryFileOnClosing As Boolean = True
  ''' <summary>
  ''' Set only by the constructor that takes header and flag data. It makes SampleCount return the
  ''' base count at once.
  ''' </summary>
  Private _sampleCountBaseRequired As Boolean
#End Region

#Region " Constructor "
  ''' <summary>
  ''' Only the tab page settings are taken, as a copy. A Nothing argument throws
  ''' ExNullParamException, while settings that are Nothing leave the base defaults in place.
  ''' </summary>
  Public Sub New(tempOfflineData As OsiOfflineData)
   MyBase.New()
   If tempOfflineData Is Nothing Then Throw New ExNullParamException("tempOfflineData")
   If tempOfflineData.TabpageSettings Is Nothing Then Exit Sub
   Me.TabpageSettings = tempOfflineData.TabpageSettings.Copy
  End Sub
  Public Sub New(fullfilename As String, historyTabpageSettings As OsiTabpageSettings)
   MyBase.New(fullfilename, historyTabpageSettings)
  End Sub
  Public Sub New(fullfilename As String, headerData As Core.Structures.PointStreamReaderHeaderData, tabpageSettings As OsiTabpageSettings, flagData As OsiFlagCollection)
   MyBase.New(fullfilename, headerData, tabpageSettings, flagData)
   _sampleCountBaseRequired = True
  End Sub
  Public Sub New(sourceOnlineControl As INTERFACEs.IOsiControl, fullfilename As String, headerData As Core.Structures.PointStreamReaderHeaderData)
   ' The source control's history tab page settings are copied, so later edits to this object's
   ' settings do not reach the source control.
   MyBase.New(fullfilename, headerData, sourceOnlineControl.OnlineData.HistoryTabpageSettings.Copy, Nothing)
  End Sub
  ''' <summary>
  ''' Marks the history as file based and targets the offline control. Because _historySource is
  ''' File, the RAM properties throw for this instance.
  ''' </summary>
  Public Sub New(sourceOnlineControl As Core.INTERFACEs.IOsiControl, targetOfflineControl As Core.INTERFACEs.IOsiControl, tempOfflineData As OsiOfflineData, deleteHistoryFileOnClosing As Boolean)
   MyBase.New(tempOfflineData)
   Me._historySource = OsiHistorySource.File
   Me._sourceOnlineControl = sourceOnlineControl
   Me._deleteHistoryFileOnClosing = deleteHistoryFileOnClosing
   Me.OsiControl = targetOfflineControl
  End Sub
  ''' <summary>
  ''' The control is checked for Nothing, then IsOpen, then CheckHistorySupport runs, and only after
  ''' those does the RAM snapshot get built.
  ''' </summary>
  Public Sub New(sourceOnlineControl As INTERFACEs.IOsiControl)
   MyBase.New()
   Me._historySource = OsiHistorySource.RAM
   If sourceOnlineControl Is Nothing Then Throw New ExNullParamException("sourceOnlineControl")
   If Not sourceOnlineControl.IsOpen Then Throw New ExOsiClosedException
   sourceOnlineControl.CheckHistorySupport()
   Me.OsiControl = sourceOnlineControl
   Me._sourceOnlineControl = sourceOnlineControl
   Me._ramAndPointArrayData = New Core.Structures.OsiRamAndPointArraysData(sourceOnlineControl)

   ' Dates and sample count are read once from the snapshot. StartDate and EndDate return these
   ' fields, so they do not follow samples taken later.
   Me._StartDate = Me._ramAndPointArrayData.RamStartDate
   Me._EndDate = Me._ramAndPointArrayData.RamEndDate
   Me._sampleCount = Me._ramAndPointArrayData.RamSampleCount
   If Not sourceOnlineControl.OnlineData.HistoryTabpageSettings Is Nothing Then Me._tabpageSettings = sourceOnlineControl.OnlineData.HistoryTabpageSettings.Copy
   Me._flagArray = sourceOnlineControl.OnlineData.FlagArray
  End Sub
#End Region

#Region " Destructor "
  Protected Overrides Sub Dispose(disposing As Boolean)
   If Me.IsDisposed Then Exit Sub
   Me._sourceOnlineControl = Nothing
   Me._ramAndPointArrayData.Dispose()
   Me._ramAndPointArrayData = Nothing
   MyBase.Dispose(disposing)
  End Sub
#End Region

#Region " Properties "
  ''' <summary>
  ''' Each RAM property checks _historySource first, so a file-based instance fails with an
  ''' exception before the snapshot is read.
  ''' </summary>
  Public ReadOnly Property HistoryRamFirstSample As OsiPointF
   Get
    If Not Me._historySource = OsiHistorySource.RAM Then Throw New Exception("Invalid call. Because history ist defined as File, not RAM.")
    Return Me._ramAndPointArrayData.RamFirstSample
   End Get
  End Property
  Public ReadOnly Property HistoryRamSampleCount As Integer
   Get
    If Not Me._historySource = OsiHistorySource.RAM Then Throw New Exception("Invalid call. Because history ist defined as File, not RAM.")
    Return Me._ramAndPointArrayData.RamSampleCount
   End Get
  End Property
  Public ReadOnly Property HistoryRamPointArrays As List(Of OsiChannelPointCollection)
   Get
    If Not Me._historySource = OsiHistorySource.RAM Then Throw New Exception("Invalid call. Because history ist defined as File, not RAM.")
    Return Me._ramAndPointArrayData.RamPointArrays
   End Get
  End Property
  ''' <summary>
  ''' Despite their names, these do not check _historySource. They return StartDate and EndDate for
  ''' either source.
  ''' </summary>
  Public ReadOnly Property HistoryRamStartDate As Date
   Get
    Return Me.StartDate
   End Get
  End Property
  Public ReadOnly Property HistoryRamEndDate As Date
   Get
    Return Me.EndDate
   End Get
  End Property

  Public Property DeleteHistoryFileOnClosing As Boolean
   Get
    Return Me._deleteHistoryFileOnClosing
   End Get
   Set(value As Boolean)
    Me._deleteHistoryFileOnClosing = value
   End Set
  End Property
  Public Property SourceOnlineControl As Core.INTERFACEs.IOsiControl
   Get
    Return Me._sourceOnlineControl
   End Get
   Set(value As Core.INTERFACEs.IOsiControl)
    Me._sourceOnlineControl = value
   End Set
  End Property
  Public ReadOnly Property HistorySource As OsiHistorySource
   Get
    Return Me._historySource
   End Get
  End Property

  ''' <summary>
  ''' When _sampleCountBaseRequired is set, the base count is returned immediately. Otherwise the
  ''' result is still MyBase.SampleCount.
  ''' </summary>
  Public Overrides ReadOnly Property SampleCount As Integer
   Get
    If Me._sampleCountBaseRequired Then Return MyBase.SampleCount
    If Not Me.OsiControl Is Nothing AndAlso Me.OsiControl.OsiChannelCount > 0 Then
    End If
    Return MyBase.SampleCount
   End Get
  End Property
  Public Overrides ReadOnly Property StartDate As Date
   Get
    Return Me._StartDate
   End Get
  End Property
  Public Overrides ReadOnly Property EndDate As Date
   Get
    Return Me._EndDate
   End Get
  End Property
  ''' <summary>
  ''' Returns this object's own flag when both a target and a source control are set and either they
  ''' are the same control or the source still has online data. In every other case the base
  ''' decides.
  ''' </summary>
  Public Overrides ReadOnly Property PointTotalClipVisible As Boolean
   Get
    If Not Me.OsiControl Is Nothing AndAlso Not Me.SourceOnlineControl Is Nothing Then
     If Me.OsiControl Is Me.SourceOnlineControl OrElse Not Me.SourceOnlineControl.OnlineData Is Nothing Then Return Me._pointTotalClipVisible
    End If
    Return MyBase.PointTotalClipVisible
   End Get
  End Property
#End Region

 End Class
#End If

End Namespace
