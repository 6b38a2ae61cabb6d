' Holds the installed driver packages of a device manager and keeps them current. Refreshing asks
' every package to refresh itself, and Installed summarizes their state. When Monitored is
' switched on, a FileSystemWatcher on the INF directory turns matching file changes into a
' MonitoredContentChanged event, which first forces item refresh at the next device-manager
' refresh. createCaches produces a DriverPackageCacheCollection snapshot.
' tryCreateDriverPackageNewUsingAvailableTemplates lets a matching template's type take over a
' plain package.
#Region " Option Statements "
Option Strict On
Option Explicit On
Option Infer Off
#End Region

#Region " Imports "

Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Common
Imports System.Linq
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Common.DeviceManager.Properties

#End Region

Namespace Classes
  ''' <summary>
  ''' Implements the INTERFACEs.IDriverPackageCollection interface.
  ''' </summary>
  <System.Diagnostics.DebuggerDisplay("{ToString}")> _
  Public Class DriverPackageCollection : Inherits TCollection(Of IDriverPackage) : Implements IDriverPackageCollection

#Region " Overrides - Public "

    Public Overrides Function ToString() As String
      Return String.Concat("DRVs, ", MyBase.ToString)
    End Function
#End Region

#Region " Constructor / Destructor "

    ''' <summary>
    ''' Exposed unchanged by InstDriversFiles; nothing in this class adds to it.
    ''' </summary>
    Protected _driverFiles As New List(Of IDriverFile)
    Public Sub New(ByVal deviceManager As IDeviceManager)
      MyBase.New(deviceManager)
      ' The second assignment leaves Progress.WaitTime at 0.
      Progress.WaitTime = 500
      Progress.WaitTime = 0
    End Sub
#End Region

    ''' <summary>
    ''' A package whose vendor and provider match a template becomes a package of the template's
    ''' class (FTDI, Prolific, TIS, ...); any other package is returned as it is.
    ''' </summary>
    Protected Function tryCreateDriverPackageNewUsingAvailableTemplates(ByVal driverPackage As IDriverPackage) As IDriverPackage
      ' Matching is case-insensitive on both VID and Provider, and the first matching template in
      ' Templates wins. The new object is built from the template's runtime type through a
      ' constructor taking (package, template). A type without such a constructor makes
      ' Activator.CreateInstance throw MissingMethodException. Without Templates, or for a null
      ' package, the input is returned untouched.
      If driverPackage Is Nothing OrElse Templates Is Nothing Then Return driverPackage
      For Each template As IDriverPackage In Templates
        If String.Equals(template.VID, driverPackage.VID, StringComparison.OrdinalIgnoreCase) AndAlso
           String.Equals(template.Provider, driverPackage.Provider, StringComparison.OrdinalIgnoreCase) Then
          Return DirectCast(Activator.CreateInstance(template.GetType, driverPackage, template), IDriverPackage)
        End If
      Next
      Return driverPackage
    End Function

#Region " abstract Contextmenu creator "

    Protected Overrides Function createToolContextMenu() As ToolContextMenuBase
      Return New ToolContextMenuDeviceManager__DriverPackages__installed(DeviceManager)
    End Function
#End Region

#Region " abstract Caches creator "

    Protected Overrides Function createCaches() As System.Collections.IList
      ' The snapshot is made through the base TCacheCollection constructor, so if any package here
      ' is already disposed, the returned collection is empty.
      Return New DriverPackageCacheCollection(Me)
    End Function
#End Region


#Region " override Dispose(ByVal disposing As Boolean) "

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
      MyBase.Dispose(disposing)
    End Sub
#End Region

#Region " Public Overrides Sub Refresh( __ ) "


    Protected Overrides Function refreshMethod() As Boolean
      Dim refreshed As Boolean = False
      ' Uses Or instead of OrElse, so every package is refreshed even after one has reported a
      ' change. The result is True if at least one did, and False for an empty collection.
      For Each DriverPackage As IDriverPackage In Me
        refreshed = refreshed Or DriverPackage.Refresh( )
      Next
      Return refreshed
    End Function
#End Region


    ''' <summary>
    ''' Private, so it is reachable only through the IDriverPackageCollection interface; it reports
    ''' the base list count.
    ''' </summary>
    Private ReadOnly Property Count() As Integer Implements IDriverPackageCollection.Count
      Get
        Return MyBase.Count
      End Get
    End Property

#Region " Public Overrides ReadOnly Property Installed As Boolean "

    ''' <summary>
    ''' An empty collection counts as not installed. Otherwise the result is True only if every
    ''' package is installed, and the loop stops at the first one that is not. Example: three
    ''' packages with the second not installed give False after two checks.
    ''' </summary>
    Public Overrides ReadOnly Property Installed() As Boolean Implements IDriverPackageCollection.Installed
      Get
        If Me.Count = 0 Then Return False

        Dim InstalledContain As Boolean = True
        For Each DriverPackage As IDriverPackage In Me
          If Not DriverPackage.Installed Then
            InstalledContain = False
            Exit For
          End If
        Next

        Return InstalledContain
      End Get
    End Property
#End Region

#Region " Property InstDriversFiles As List( Of IDriverFile ) "


    ''' <summary>
    ''' Returns the same list instance each time, so a change one caller makes is seen by every
    ''' other caller.
    ''' </summary>
    Public ReadOnly Property InstDriversFiles() As List(Of IDriverFile) Implements IDriverPackageCollection.InstDriversFiles
      Get
        Return _driverFiles
      End Get
    End Property

#End Region

#Region " abstract class  "


#Region " class notification Creator  "


    Protected Overrides Function CreateNotificationsObject() As IT
      Return New DriverPackageCollectionNotification(Me)
    End Function
#End Region

#End Region

#Region " Filewatcher events "
    Private WithEvents _monitor As System.IO.FileSystemWatcher
    Private _monitors As List(Of System.IO.FileSystemWatcher)
    Private Sub _monitor_Error(ByVal sender As Object, ByVal e As System.IO.ErrorEventArgs) Handles _monitor.Error
    End Sub
    ''' <summary>
    ''' FileSystemWatcher raises these events on thread-pool threads, so the notification runs off
    ''' the thread that enabled monitoring. Changed, Created, Deleted and Renamed all lead to the
    ''' same notification without looking at which file changed.
    ''' </summary>
    Private Sub _monitor_Changed(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs) Handles _monitor.Changed
      OnMonitoredContentChanged( )
    End Sub
    Private Sub _monitor_Created(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs) Handles _monitor.Created
      OnMonitoredContentChanged( )
    End Sub
    Private Sub _monitor_Deleted(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs) Handles _monitor.Deleted
      OnMonitoredContentChanged( )
    End Sub
    Private Sub _monitor_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _monitor.Disposed
    End Sub
    Private Sub _monitor_Renamed(ByVal sender As Object, ByVal e As System.IO.RenamedEventArgs) Handles _monitor.Renamed
      OnMonitoredContentChanged( )
    End Sub
#End Region

#Region " override MonitoredContentChanged "

    ''' <summary>
    ''' Builds event arguments tagged DRV__fileWatcher with this collection as the source and passes
    ''' them to the overridable overload.
    ''' </summary>
    Private Overloads Sub OnMonitoredContentChanged()
      Dim _Args As New DALDATOR.Core.EventArgs.MonitorContentChangedEventArgs(Me, DALDATOR.Core.EventArgs.MonitorContentChangedEventArgs.Monitored.DRV__fileWatcher)
      OnMonitoredContentChanged(_Args)
    End Sub
    Protected Overrides Sub OnMonitoredContentChanged(ByVal e As DALDATOR.Core.EventArgs.MonitorContentChangedEventArgs)
      ' Marking comes before the base call, so the forced refresh is already requested when the
      ' base handles the event.
      ForceItemsRefreshByNextDeviceManagerRefresh( )
      MyBase.OnMonitoredContentChanged(e)
    End Sub
#End Region

#Region " override Monitored( value as boolean ) / (biz_monitored as bool ) "

    Public Overrides Property Monitored() As Boolean
      Get
        Return _monitored
      End Get
      Set(ByVal value As Boolean)
        ' Setting the current value returns at once. Enabling twice therefore never creates a
        ' second watcher, and disabling twice never touches a missing list.
        If _monitored = value Then Exit Property

        _monitored = value 'setting BG var
        ' Monitored reads _monitored, which was already set to value above.
        Select Case Monitored
          Case True 'enabling monitoring
            _monitors = New List(Of System.IO.FileSystemWatcher)
            _monitors.Add(New System.IO.FileSystemWatcher)
            For Each _monitor As System.IO.FileSystemWatcher In _monitors
              Dim FileSystemWatcher1 As System.IO.FileSystemWatcher = _monitor
              ' Path, filter and subdirectory flag are read only here, when monitoring starts; a
              ' subclass that changes them must switch Monitored off and on for the change to
              ' apply. FileSystemWatcher.Path throws ArgumentException for a directory that does
              ' not exist.
              FileSystemWatcher1.Path = monitorPath
              FileSystemWatcher1.Filter = monitorFilter
              FileSystemWatcher1.IncludeSubdirectories = IncludeSubdirectories
              FileSystemWatcher1.NotifyFilter = _
                   System.IO.NotifyFilters.FileName Or _
                   System.IO.NotifyFilters.DirectoryName Or _
                   System.IO.NotifyFilters.Attributes Or _
                   System.IO.NotifyFilters.Size Or _
                   System.IO.NotifyFilters.LastWrite Or _
                   System.IO.NotifyFilters.LastAccess Or _
                   System.IO.NotifyFilters.Security
              ' Mono's watcher (inotify) reports every read as a LastAccess change, so the refresh
              ' reading the packages started the next one, endlessly, and the manager stayed busy;
              ' NTFS updates access times an hour apart at most, if at all.
              If Type.GetType("Mono.Runtime") IsNot Nothing Then FileSystemWatcher1.NotifyFilter = FileSystemWatcher1.NotifyFilter And Not System.IO.NotifyFilters.LastAccess

              AddHandler FileSystemWatcher1.Changed, AddressOf _monitor_Changed
              AddHandler FileSystemWatcher1.Created, AddressOf _monitor_Created
              AddHandler FileSystemWatcher1.Deleted, AddressOf _monitor_Deleted
              AddHandler FileSystemWatcher1.Disposed, AddressOf _monitor_Disposed
              AddHandler FileSystemWatcher1.Error, AddressOf _monitor_Error
              AddHandler FileSystemWatcher1.Renamed, AddressOf _monitor_Renamed

              ' Raising is enabled last, after every setting and handler is in place, so no event
              ' fires before it can be handled.
              FileSystemWatcher1.EnableRaisingEvents = True
            Next
          Case False 'disabling monitoring
            ' Handlers are removed before each watcher is disposed, so later events no longer
            ' reach this collection. The list is then dropped, and enabling again builds fresh
            ' watchers.
            For Each _monitor As System.IO.FileSystemWatcher In _monitors
              RemoveHandler _monitor.Changed, AddressOf _monitor_Changed
              RemoveHandler _monitor.Created, AddressOf _monitor_Created
              RemoveHandler _monitor.Deleted, AddressOf _monitor_Deleted
              RemoveHandler _monitor.Disposed, AddressOf _monitor_Disposed
              RemoveHandler _monitor.Error, AddressOf _monitor_Error
              RemoveHandler _monitor.Renamed, AddressOf _monitor_Renamed

              _monitor.Dispose( )
            Next

            _monitors.Clear( )
            _monitors = Nothing
        End Select
      End Set
    End Property
    ''' <summary>
    ''' Overridable so a derived collection can watch another directory, file pattern or depth. The
    ''' defaults are the device manager's INF directory, *.inf files and no subdirectories.
    ''' </summary>
    Protected Overridable ReadOnly Property monitorPath() As String
      Get
        Return DALDATOR.Core.Common.DeviceManager.Properties.DeviceManger.INFDir
      End Get
    End Property
    Protected Overridable ReadOnly Property monitorFilter() As String
      Get
        Return "*.inf"
      End Get
    End Property
    Protected Overridable ReadOnly Property IncludeSubdirectories() As Boolean
      Get
        Return False
      End Get
    End Property
#End Region

  End Class
End Namespace
