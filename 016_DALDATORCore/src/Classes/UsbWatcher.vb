' Watches WMI for Win32_USBControllerDevice instances being created or deleted and re-raises each
' one as _UsbAdd or _UsbRemoved. The constructor builds two event queries, wraps each in a
' ManagementEventWatcher and starts both. The WithEvents handlers turn every EventArrived into the
' matching public event, with the raw WMI arguments attached. Monitoring becomes True only when
' both watchers have started. Dispose stops and releases the watchers; ManagementEventWatcher
' raises EventArrived on its own worker thread, so handlers may run off the caller's thread.
Imports System.Management

Namespace Classes
    Public Class UsbWatcher
        Implements IDisposable

#Region "Events"

        Public Event _UsbAdd(sender As Object, e As UsbWatcherEventArgs)
        Public Event _UsbRemoved(sender As Object, e As UsbWatcherEventArgs)
        Public Class UsbWatcherEventArgs
            Inherits System.EventArgs
            ''' <summary>
            ''' Exposes the raw WMI arguments; their NewEvent object carries the TargetInstance that
            ''' was added or removed.
            ''' </summary>
            Public EventArrivedEventArgs As EventArrivedEventArgs

            Public Sub New(ByVal eventArrivedEventArgs As EventArrivedEventArgs)
                Me.EventArrivedEventArgs = eventArrivedEventArgs
            End Sub
        End Class

#End Region

#Region "Fields"

        Private WithEvents _EventUsbAdd As EventQuery
        Private WithEvents _EventUsbRemoved As EventQuery
        Private WithEvents _usbAddWatcherObj As ManagementEventWatcher
        Private WithEvents _usbRemovedWatcherObj As ManagementEventWatcher
        ''' <summary>
        ''' WITHIN 1 makes WMI poll every second, so a plug or unplug can be reported up to about
        ''' one second late.
        ''' </summary>
        Const ABFRAGEAdd As String = "SELECT * FROM __InstanceCreationEvent WITHIN 1 " + "WHERE Targetinstance ISA 'Win32_USBControllerdevice'"
        Const ABFRAGERemoved As String = "SELECT * FROM __InstanceDeletionEvent WITHIN 1 " + "WHERE Targetinstance ISA 'Win32_USBControllerdevice'"
        Private _monitoring As Boolean

#End Region

#Region "Constructors"

        Public Sub New()
            ' If a watcher cannot be made (no WMI, as under Mono) or either Start throws, the
            ' exception is traced, the watchers made so far are stopped and Monitoring stays False.
            Try
                _EventUsbAdd = New EventQuery(ABFRAGEAdd)
                _EventUsbRemoved = New EventQuery(ABFRAGERemoved)
                _usbAddWatcherObj = New ManagementEventWatcher(_EventUsbAdd)
                _usbRemovedWatcherObj = New ManagementEventWatcher(_EventUsbRemoved)
                _usbAddWatcherObj.Start()
                _usbRemovedWatcherObj.Start()
                _monitoring = True
            Catch ex As Exception
                System.Diagnostics.Trace.TraceError(ex.ToString())
                ' The null-conditional calls are needed because the exception may occur before one
                ' or both watchers exist.
                _usbAddWatcherObj?.Stop()
                _usbRemovedWatcherObj?.Stop()
            End Try
        End Sub

#End Region

#Region "Implements"
        ''' <summary>
        ''' Stops both watchers before passing them to ObjectEx.Dispose, then clears the fields. Any
        ''' later call here skips the Stop calls through the ?. guards.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            _usbAddWatcherObj?.Stop()
            _usbRemovedWatcherObj?.Stop()
            ObjectEx.Dispose(_usbAddWatcherObj)
            ObjectEx.Dispose(_usbRemovedWatcherObj)
            _usbAddWatcherObj = Nothing
            _usbRemovedWatcherObj = Nothing
        End Sub

#End Region

#Region "Properties"


        Public ReadOnly Property Monitoring As Boolean
            Get
                Return _monitoring
            End Get
        End Property

#End Region


#Region "Methods"


        ''' <summary>
        ''' Forwards every creation event as _UsbAdd, with this watcher as sender rather than the
        ''' WMI watcher.
        ''' </summary>
        Private Sub _usbAddWatcherObj_eventArrived(ByVal sender As Object, _
                                                  ByVal e As EventArrivedEventArgs) _
                                                  Handles _usbAddWatcherObj.EventArrived
            RaiseEvent _UsbAdd(Me, New UsbWatcherEventArgs(e))

        End Sub

        Private Sub _WatcherUsbRemoved_EventArrived(ByVal sender As Object, _
                                                  ByVal e As EventArrivedEventArgs) _
                                                  Handles _usbRemovedWatcherObj.EventArrived
            RaiseEvent _UsbRemoved(Me, New UsbWatcherEventArgs(e))
        End Sub

#End Region


    End Class
End Namespace
