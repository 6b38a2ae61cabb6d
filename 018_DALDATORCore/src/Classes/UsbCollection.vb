' Lists the USB device instances under the registry USB enum key that have a matching template and
' supported driver packages. refreshMethod reads the vendor&product subkeys and keeps those whose
' VID matches a template and whose PID has supported driver packages. It records one registry path
' per instance subkey together with its template, rebuilds the items when counts differ or a
' refresh is forced, and then refreshes every item. New items are created from the matching
' template's runtime type, on the InvokableControl's thread when one exists. Monitored starts or
' stops a registry monitor and a UsbWatcher, whose events all feed into OnMonitoredContentChanged.
Imports System.ComponentModel
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.Common.DeviceManager.Functions
Imports DALDATOR.Core.Structures

Namespace Classes
  <DebuggerDisplay("{ToString}")>
  Public Class UsbCollection
    Inherits TCollection(Of IUSB)
    Implements IUSBCollection

    ''' <summary>
    ''' Number of vendor&amp;product subkeys seen at the last refresh; it is part of the rebuild
    ''' test.
    ''' </summary>
    Private _lastItmCount As Integer

    Protected Overrides Function CreateNotificationsObject() As IT
      Return New UsbCollectionNotification(Me)
    End Function

#Region "Methods"

    Public Overridable Overloads Function Rescan() As ExeResponse Implements IUSBCollection.Rescan
      ' The enum member's name is passed as the devcon command text.
      Return DeviceManager.Devcon.RunCommand(Enums.ExeDevconCommand.Rescan.ToString)
    End Function
    Public Overridable Overloads Function DevconRemove() As ExeResponse Implements IUSBCollection.DevconRemove
      Dim result As New ExeResponse
      Dim resultsHARDWARE_Ids As New List(Of ExeResponse)
      Dim Usbs As New List(Of IUSB)
      ' A snapshot, so the loop does not enumerate the collection while devices are removed.
      Usbs.AddRange(Me)
      For Each itm In Usbs
        result = itm.DevconRemove
        resultsHARDWARE_Ids.Add(result)
        If result.IsSuccess Then
        Else
        End If
      Next
      ' Unlike DPInstRemoveDriverPackages in the installed-package collection, both devcon methods
      ' pass False as the second argument.
      Return getResponseFromResponses(resultsHARDWARE_Ids, False, Enums.ExeWrapperType.Devcon)
    End Function
    Public Overridable Overloads Function DevconUpdateUSBs() As ExeResponse Implements IUSBCollection.DevconUpdateUSBs
      Dim result As New ExeResponse
      Dim resultsHARDWARE_Ids As New List(Of ExeResponse)
      Dim Usbs As New List(Of IUSB)
      Usbs.AddRange(Me)
      For Each itm In Usbs
        result = itm.DevconUpdateByBestDriverPackage
        resultsHARDWARE_Ids.Add(result)
        If result.IsSuccess Then
        Else
        End If
      Next
      Return getResponseFromResponses(resultsHARDWARE_Ids, False, Enums.ExeWrapperType.Devcon)
    End Function


    Public Overrides Function ToString() As String
      Return "USBs, " & MyBase.ToString
    End Function

#End Region

#Region "Constructors"

    Public Sub New(ByVal deviceManager As IDeviceManager)
      MyBase.New(deviceManager)
    End Sub

#End Region

#Region "Overrides"
    Protected Overrides Function createToolContextMenu() As ToolContextMenuBase
      Return New ToolContextMenuDeviceManager__USBs(DeviceManager)
    End Function

    Protected Overrides Function createCaches() As System.Collections.IList
      Return New UsbCacheCollection(Me)
    End Function

    Protected Overrides Function refreshMethod() As Boolean
      Dim hwRequestedChanged As Boolean = False

      Dim Key As String = "HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Enum\USB"

      Dim hwIDs() As String = RegistryEx.GetSubRegNames(Key)

      ' Without devcon no subkeys are processed, so identifier stays empty and a non-empty
      ' collection is rebuilt to empty.
      If DeviceManager.Devcon.CanLaunch = False Then Array.Resize(hwIDs, 0)

      Dim identifier As New List(Of String)
      Dim hwInstances As New List(Of IUSB)
      For Each hwVendorProduct In hwIDs
        ' Only names with exactly one '&' are kept, such as VID_1234&PID_5678; a name with a
        ' further &-part is skipped.
        If hwVendorProduct.Split("&").Length <> 2 Then Continue For
        For Each _template In Me.Templates
          ' The template's VID is matched case-insensitively as a "vid_" substring.
          If hwVendorProduct.ToLower.Contains(String.Format("vid_{0}", _template.VID.ToLower)) = False Then Continue For
          Dim i As Integer = hwVendorProduct.ToUpper.IndexOf("PID_")
          If i <= -1 Then Continue For
          ' IndexOf is zero-based and Mid is one-based, so i + 4 + 1 is the first character after
          ' "PID_". For VID_1234&PID_5678, i = 9 and Mid(..., 14, 4) gives 5678.
          Dim supportedDriverPackages As List(Of IDriverPackage) = DeviceManger.GetSupportedDriverPackagesFromDriversByPID(Mid(hwVendorProduct, i + 4 + 1, 4), DeviceManager, True, False)
          If supportedDriverPackages Is Nothing OrElse supportedDriverPackages.Count = 0 Then Continue For

          Dim hwInstances_ As String() = RegistryEx.GetSubRegNames(String.Format("{0}\{1}", Key, hwVendorProduct))
          For Each hwInstance In hwInstances_
            Dim value As String = String.Format("{0}\{1}\{2}", Key, hwVendorProduct, hwInstance)
            ' identifier holds full instance paths, and hwInstances holds the template at the same
            ' index. An instance already recorded keeps the first template that matched it.
            If identifier.Contains(value) = False Then
              identifier.Add(value)
              hwInstances.Add(_template)
            End If
          Next
        Next
      Next

      If Progress.IsRunning = False Then
        Progress.RaiseProgressBegin()
      End If

      ' Rebuilds when the subkey count changed, when the item count differs from the number of
      ' matched instances, or when a refresh is forced.
      If hwIDs.Length <> _lastItmCount OrElse Count <> identifier.Count OrElse _forceItemsRefreshByNextDeviceManagerRefresh Then
        Progress.ReportProgress(0, identifier.Count)
        'INITALIIZE
        hwRequestedChanged = True
        Clear(True)
        Dim num As Integer = 0
        For i As Integer = 0 To identifier.Count - 1
          num += 1
          Progress.ReportProgress(num, identifier.Count)
          Dim usb As IUSB = Nothing
          Dim i_ = i
          ' When InvokableControl exists, creation goes through InvokableControl.Invoke so
          ' instances are built on that control's thread. i_ holds this iteration's index for the
          ' lambda.
          If DeviceManager IsNot Nothing AndAlso DeviceManager.InvokableControl IsNot Nothing Then
            usb = DeviceManager.InvokableControl.Invoke(Function() Activator.CreateInstance(hwInstances(i_).GetType, DeviceManager, _
                                                                                         hwInstances(i_).hwPovider, _
                                                                                         identifier(i_)))
          Else
            ' The template's runtime type needs a public constructor taking the device manager,
            ' hwPovider and the identifier; otherwise Activator.CreateInstance throws
            ' MissingMethodException.
            usb = Activator.CreateInstance(hwInstances(i_).GetType, DeviceManager, _
                                                                                         hwInstances(i_).hwPovider, _
                                                                                         identifier(i_))
          End If
          Me.Add(usb)
        Next
        WriteLine(DeviceManger.StudySubject.newItems, "Neue Elemente Erstellt    >>USBs")
      End If

      'REFRESH
      For i As Integer = 0 To Count - 1
        ' Every item is refreshed on each call, whether or not the list was rebuilt.
        Me.Item(i).Refresh()
        Progress.ReportProgress(i + 1, Count)
      Next

      _lastItmCount = hwIDs.Length
      identifier.Clear()
      identifier = Nothing
      hwInstances.Clear()
      hwInstances = Nothing

      If Progress.IsRunning = False Then
        Progress.RaiseProgressCompleted()
      End If

      ' Returns True only when the items were rebuilt.
      Return hwRequestedChanged
    End Function
    Public Overrides ReadOnly Property Installed As Boolean Implements IUSBCollection.Installed
      Get
        ' An empty collection counts as not installed; otherwise every item must be installed.
        If Count = 0 Then Return False
        For Each itm In Me
          If itm.Installed = False Then Return False
        Next
        Return True
      End Get
    End Property

    ''' <summary>
    ''' Registry monitors created while Monitored is True, and Nothing otherwise.
    ''' </summary>
    Private _monitors As List(Of RegistryMonitor)
    Private WithEvents _monitor1 As RegistryMonitor
    Private WithEvents _monitor2 As UsbWatcher
    Private Sub _regWatcher__Error(ByVal sender As Object, ByVal e As System.IO.ErrorEventArgs) Handles _monitor1._Error

    End Sub
    Private Sub _regWatcher__RegChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _monitor1._RegChanged
      ' Each handler turns its monitor event into a MonitorContentChangedEventArgs tagged with the
      ' source: registry, added or removed.
      OnMonitoredContentChanged(New EventArgs.MonitorContentChangedEventArgs(Me, EventArgs.MonitorContentChangedEventArgs.Monitored.USB__registry))
    End Sub
    Private Sub _monitor2__UsbAdd(ByVal sender As Object, ByVal e As UsbWatcher.UsbWatcherEventArgs) Handles _monitor2._UsbAdd
      OnMonitoredContentChanged(New EventArgs.MonitorContentChangedEventArgs(Me, EventArgs.MonitorContentChangedEventArgs.Monitored.USB__added))
    End Sub
    Private Sub _monitor2__UsbRemoved(ByVal sender As Object, ByVal e As UsbWatcher.UsbWatcherEventArgs) Handles _monitor2._UsbRemoved
      OnMonitoredContentChanged(New EventArgs.MonitorContentChangedEventArgs(Me, EventArgs.MonitorContentChangedEventArgs.Monitored.USB__removed))
    End Sub

    Protected Overrides Sub OnMonitoredContentChanged(ByVal e As EventArgs.MonitorContentChangedEventArgs)
      MyBase.OnMonitoredContentChanged(e)
    End Sub

#End Region

    ''' <summary>
    ''' The setter acts only when the value changes. Turning monitoring on creates and starts a
    ''' monitor on HKLM\SYSTEM\CurrentControlSet, and any change under that key is reported as a USB
    ''' registry change. It also creates the UsbWatcher, whose WithEvents handlers report additions
    ''' and removals. Turning it off detaches the handlers, stops and drops the monitors, and
    ''' disposes the watcher.
    ''' </summary>
    Public Overrides Property Monitored As Boolean
      Get
        Return _monitored
      End Get
      Set(value As Boolean)
        If Me._monitored <> value Then
          Me._monitored = value

          Select Case Me.Monitored
            Case True
              _monitors = New List(Of RegistryMonitor)
              _monitors.Add(New RegistryMonitor(Microsoft.Win32.RegistryHive.LocalMachine, "SYSTEM\CurrentControlSet"))
              For Each _monitor As RegistryMonitor In _monitors
                AddHandler _monitor._RegChanged, AddressOf _regWatcher__RegChanged
                AddHandler _monitor._Error, AddressOf _regWatcher__Error
                _monitor.Start()
              Next
              _monitor2 = New UsbWatcher

            Case False
              For Each _monitor As RegistryMonitor In _monitors
                RemoveHandler _monitor._RegChanged, AddressOf _regWatcher__RegChanged
                RemoveHandler _monitor._Error, AddressOf _regWatcher__Error
                _monitor.Stop()
              Next
              _monitors.Clear()
              _monitors = Nothing
              _monitor2.Dispose()
              _monitor2 = Nothing
          End Select

        End If
      End Set
    End Property
  End Class

End Namespace
