' Holds the data behind a history view. It is built either from a file (header data, a copied
' offline data or a file name) or as a RAM snapshot of an open online control. The RAM constructor
' relies on OsiRamAndPointArraysData, which copies every channel's points with X shifted so the
' earliest sample sits at 0. That constructor may then correct temperatures, and it takes the
' start, end and sample count from the snapshot. The HistoryRam accessors read the snapshot and
' throw for any other source, and Dispose releases it. Start and end dates come from the stored
' fields, not from an attached control as in the base class.
Option Strict On

Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Instances
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Structures
Imports System.IO

Namespace Classes
''' <summary>
''' Die OsiHistoryDataItem Klasse ist für die volle Verwaltung eines Histories erfordelich. 
''' </summary>
''' <remarks></remarks>
<System.Diagnostics.DebuggerNonUserCode()> _
Public Class OsiHistoryData
    Inherits OsiOfflineData

#Region "Fields"
    ''' <summary>
    ''' Snapshot of the source control's points and range data. Only the RAM constructor fills it;
    ''' otherwise it stays the default structure.
    ''' </summary>
    Private _ramAndPointArrayData As OsiRamAndPointArraysData
    ''' <summary>
    ''' The online control the history was taken from. It can differ from OsiControl, which is the
    ''' control showing the history.
    ''' </summary>
    Private _sourceOnlineControl As IOsiControl
    ''' <summary>
    ''' Only the RAM constructor and the four-argument file constructor set this; the other
    ''' constructors leave the enum's default value.
    ''' </summary>
    Private _historySource As OsiHistorySource
    ''' <summary>
    ''' Starts as True; only the four-argument constructor and the property setter change it.
    ''' </summary>
    Private _deleteHistoryFileOnClosing As Boolean = True
    ''' <summary>
    ''' Set only by the header-data constructor and read in SampleCount.
    ''' </summary>
    Private _sampleCountBaseRequired As Boolean
#End Region

#Region "Constructors"
    ''' <summary>
    ''' HistorySource muss mindestens auf File gesetzt werden. Ansonsten können die Daten nicht dargestellt werden!
    ''' </summary>
    ''' <param name="tempOfflineData"></param>
    ''' <remarks></remarks>
    Sub New(ByVal tempOfflineData As OsiOfflineData)
        ' A null source throws. A source without tab settings leaves this object's settings unset
        ' instead of failing.
        If tempOfflineData Is Nothing Then Throw New ExNullParamException(NameOf(tempOfflineData))
        If tempOfflineData.TabpageSettings Is Nothing Then Exit Sub
        ' Taken as a copy, so edits to the history's tab settings do not reach the source object.
        Me.TabpageSettings = tempOfflineData.TabpageSettings.Copy
    End Sub

    Sub New(ByVal fullfilename As String, _
            ByVal historyTabpageSettings As OsiTabpageSettings)
        ' The tab settings are stored as given, not copied.
        MyBase.New(fullfilename, historyTabpageSettings)
    End Sub

    Sub New(ByVal fullfilename As String, _
            ByVal headerData As PointStreamReaderHeaderData, _
            ByVal tabpageSettings As OsiTabpageSettings, _
            ByVal flagData As OsiFlagCollection)
        ' Sample count, dates and file name come from the header through the base constructor.
        MyBase.New(fullfilename, headerData, tabpageSettings, flagData)
        _sampleCountBaseRequired = True
    End Sub
    Sub New(ByVal sourceOnlineControl As IOsiControl, _
            ByVal fullfilename As String, _
            ByVal headerData As PointStreamReaderHeaderData)
        ' The online control's history tab settings are copied, so the history view can change its
        ' own settings without touching the online control's. No flag collection is passed.
        MyBase.New(fullfilename, headerData, sourceOnlineControl.OnlineData.HistoryTabpageSettings.Copy, Nothing)
        _sourceOnlineControl = sourceOnlineControl
    End Sub
    Sub New(ByVal sourceOnlineControl As IOsiControl, _
            ByVal targetOfflineControl As IOsiControl, _
            ByVal tempOfflineData As OsiOfflineData, _
            ByVal deleteHistoryFileOnClosing As Boolean)
        ' Takes file name, counts, dates, ranges and flags from the temporary data. The history
        ' then shows on the target control while still remembering the online source.
        MyBase.New(tempOfflineData)
        _historySource = OsiHistorySource.File
        _sourceOnlineControl = sourceOnlineControl
        _deleteHistoryFileOnClosing = deleteHistoryFileOnClosing
        Me.OsiControl = targetOfflineControl
    End Sub
    ''' <summary>
    ''' A RAM history: a snapshot of the open online control's points, start, end and sample count.
    ''' </summary>
    Sub New(ByVal sourceOnlineControl As IOsiControl)
        _historySource = OsiHistorySource.RAM
        ' A missing control throws ExNullParamException and a closed one throws
        ' ExOsiClosedException, before any data is read.
        If sourceOnlineControl Is Nothing Then Throw New ExNullParamException(NameOf(sourceOnlineControl))
        If Not sourceOnlineControl.IsOpen Then Throw New ExOsiClosedException
        sourceOnlineControl.CheckHistorySupport()
        ' The source control is both the displaying control and the source, which makes
        ' PointTotalClipVisible use this object's own flag.
        Me.OsiControl = sourceOnlineControl
        _sourceOnlineControl = sourceOnlineControl
        ' Throws unless every channel's point array of the source is blocked, so the caller must
        ' block them before this constructor runs.
        _ramAndPointArrayData = New OsiRamAndPointArraysData(sourceOnlineControl)
        ' A viewer given a temperature correction (wavelength, emissivity) shows its history corrected.
        Dim viewer As IPointStreamViewerOffline = TryCast(sourceOnlineControl, IPointStreamViewerOffline)
        ' Runs only when the control is an offline viewer with a positive user emissivity. The Y
        ' of every point in the snapshot's collections is replaced by the corrected temperature.
        If viewer IsNot Nothing AndAlso viewer.TemperatureCorrectionUserEmissivity > 0 Then
            For Each points As OsiChannelPointCollection In _ramAndPointArrayData.RamPointArrays
                For i As Integer = 0 To points.Count - 1
                    Dim point As OsiPointF = points(i, False, 0.0)
                    point.Y = Pyrometry.Temperature.CorrectEmissivity(point.Y, viewer.TemperatureCorrectionDetectorEffectiveWaveLength, viewer.TemperatureCorrectionUserEmissivity)
                    points(i, False, 0.0) = point
                Next
            Next
        End If
        ' The snapshot's dates are the source's start date base plus the earliest and latest
        ' sample X in milliseconds. For example, X values 2000 and 62000 give a start 2 s and an
        ' end 62 s after the base.
        _StartDate = _ramAndPointArrayData.RamStartDate
        _EndDate = _ramAndPointArrayData.RamEndDate
        _sampleCount = _ramAndPointArrayData.RamSampleCount
        ' Tab settings are copied only when present. The flag array is assigned, so the jagged
        ' array is shared with the online data rather than duplicated.
        If sourceOnlineControl.OnlineData.HistoryTabpageSettings IsNot Nothing Then Me.TabpageSettings = sourceOnlineControl.OnlineData.HistoryTabpageSettings.Copy
        _flagArray = sourceOnlineControl.OnlineData.FlagArray
    End Sub
#End Region

#Region "Methods"
#Region "... Dispose"
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' A repeat call returns at once.
        If Me.IsDisposed Then Exit Sub

        _sourceOnlineControl = Nothing
        ' For a file history this is the default structure; its Dispose skips the missing list and
        ' still flushes memory.
        _ramAndPointArrayData.Dispose()
        _ramAndPointArrayData = Nothing
        MyBase.Dispose(disposing)
    End Sub
#End Region
#End Region

#Region "Properties"
    Public ReadOnly Property HistoryRamFirstSample As OsiPointF
        Get
            ' Only a RAM history has a snapshot, so any other source throws here. The next two
            ' properties follow the same rule.
            If _historySource <> OsiHistorySource.RAM Then
                Throw New Exception("Invalid call. Because history ist defined as File, not RAM.")
            End If
            Return _ramAndPointArrayData.RamFirstSample
        End Get
    End Property
    Public ReadOnly Property HistoryRamSampleCount As Integer
        Get
            If _historySource <> OsiHistorySource.RAM Then
                Throw New Exception("Invalid call. Because history ist defined as File, not RAM.")
            End If
            Return _ramAndPointArrayData.RamSampleCount
        End Get
    End Property
    Public ReadOnly Property HistoryRamPointArrays As List(Of OsiChannelPointCollection)
        Get
            If _historySource <> OsiHistorySource.RAM Then
                Throw New Exception("Invalid call. Because history ist defined as File, not RAM.")
            End If
            Return _ramAndPointArrayData.RamPointArrays
        End Get
    End Property
    Public ReadOnly Property HistoryRamStartDate As Date
        Get
            ' Reads StartDate, which in this class returns the stored field. It therefore works
            ' for file histories too and does no RAM check.
            Return Me.StartDate
        End Get
    End Property
    Public ReadOnly Property HistoryRamEndDate As Date
        Get
            Return Me.EndDate
        End Get
    End Property
    ''' <summary>
    ''' If set to false then the history file will not be deleted on closing
    ''' </summary>
    ''' <remarks></remarks>
    Public Property DeleteHistoryFileOnClosing As Boolean
        Get
            Return _deleteHistoryFileOnClosing
        End Get
        Set(ByVal value As Boolean)
            _deleteHistoryFileOnClosing = value
        End Set
    End Property
    ''' <summary>
    ''' Sourcecontrol can be alter from outside
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SourceOnlineControl As IOsiControl
        Get
            Return _sourceOnlineControl
        End Get
        Set(value As IOsiControl)
            _sourceOnlineControl = value
        End Set
    End Property

    Public ReadOnly Property HistorySource As OsiHistorySource
        Get
            Return _historySource
        End Get
    End Property

    ''' <summary>
    ''' Sampling property könnte auch OsiOfflineData.SampleCount und 0 bei RAM history Daten zurückliefern
    ''' </summary>
    Public Overrides ReadOnly Property SampleCount As Integer
        Get
            If _sampleCountBaseRequired Then    'Damit im Ctor bei der Initialisierung immer auf die Base prop zugegriffen wird
                Return MyBase.SampleCount
            End If
            If OsiControl IsNot Nothing AndAlso OsiControl.OsiChannelCount > 0 Then
            End If
            Return MyBase.SampleCount
        End Get
    End Property

    ''' <summary>
    ''' Gets the start date for the current history data.
    ''' </summary>
    Public Overrides ReadOnly Property StartDate() As Date
        Get
            ' Overrides the base property, which would follow the attached control's range. The
            ' history keeps the start fixed at what the constructor stored.
            Return _StartDate
        End Get
    End Property
    ''' <summary>
    ''' Gets the end date for the current history data.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property EndDate() As Date
        Get
            ' Like StartDate, this returns the stored end and ignores the attached control's X
            ' range.
            Return _EndDate
        End Get
    End Property
    ''' <summary>
    ''' Gets the PointTotalClipVisible property
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property PointTotalClipVisible As Boolean
        Get
            ' This object's own flag is used when both controls are set and either the history
            ' shows on its source control or the source still has online data. Otherwise the base
            ' property decides.
            If OsiControl IsNot Nothing AndAlso SourceOnlineControl IsNot Nothing AndAlso _
               (OsiControl Is SourceOnlineControl OrElse SourceOnlineControl.OnlineData IsNot Nothing) Then
                Return _pointTotalClipVisible
            End If
            Return MyBase.PointTotalClipVisible
        End Get
    End Property
#End Region

End Class
End Namespace
