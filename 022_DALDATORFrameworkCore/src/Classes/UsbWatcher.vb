' Watches Windows Management Instrumentation for USB controller devices being created or deleted,
' and relays each notification as a _UsbAdd or _UsbRemoved event. The constructor builds one event
' query and one watcher per direction and starts both, so monitoring begins at construction.
' Monitoring tells whether that start succeeded. Each arrival is wrapped unchanged in
' UsbWatcherEventArgs, and Dispose stops and releases both watchers.
Imports System.Management

Namespace Classes

    ''' <summary>
    ''' A USB Watcher class.
    ''' </summary>
    Public Class UsbWatcher

        Implements IDisposable

#Region " Events "

        Public Event _UsbAdd(sender As Object, e As UsbWatcherEventArgs)
        Public Event _UsbRemoved(sender As Object, e As UsbWatcherEventArgs)

#End Region

#Region " Private Const "

        ''' <summary>
        ''' WITHIN 1 makes WMI poll for new instances every second, so a notification can arrive up
        ''' to about a second after the device appears.
        ''' </summary>
        Private Const ABFRAGEAdd As String =
            "SELECT *" & _
            " FROM __InstanceCreationEvent WITHIN 1" & _
            " WHERE Targetinstance ISA 'Win32_USBControllerdevice'"

        Private Const ABFRAGERemoved As String =
            "SELECT *" & _
            " FROM __InstanceDeletionEvent WITHIN 1" & _
            " WHERE Targetinstance ISA 'Win32_USBControllerdevice'"

#End Region

#Region " Private Fields "

        ''' <summary>
        ''' WithEvents lets the Handles clauses below attach to whichever watcher instance is
        ''' assigned to these fields.
        ''' </summary>
        Private WithEvents _EventUsbAdd As EventQuery
        Private WithEvents _EventUsbRemoved As EventQuery
        Private WithEvents _usbAddWatcherObj As ManagementEventWatcher
        Private WithEvents _usbRemovedWatcherObj As ManagementEventWatcher

#End Region

        Private _monitoring As Boolean

        Public Sub New()

            '-----------------------
            ' Initialize EventQueries

            _EventUsbAdd = New EventQuery(ABFRAGEAdd)
            _EventUsbRemoved = New EventQuery(ABFRAGERemoved)

            '-----------------------
            ' Initialize _usbAddWatcherObj

            _usbAddWatcherObj = New ManagementEventWatcher(_EventUsbAdd)

            '-----------------------
            ' Initialize _usbRemovedWatcherObj

            _usbRemovedWatcherObj = New ManagementEventWatcher(_EventUsbRemoved)

            ' If WMI refuses either subscription, the error is traced, both watchers are stopped
            ' and Monitoring stays False.
            Try
                _usbAddWatcherObj.Start()
                _usbRemovedWatcherObj.Start()
                _monitoring = True
            Catch ex As Exception
                System.Diagnostics.Trace.TraceError(ex.ToString())
                _usbAddWatcherObj.Stop()
                _usbRemovedWatcherObj.Stop()
            End Try

        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose

            _usbAddWatcherObj.Stop()
            _usbRemovedWatcherObj.Stop()

            Framework.Core.Classes.ObjectEx.Dispose(_usbAddWatcherObj)
            Framework.Core.Classes.ObjectEx.Dispose(_usbRemovedWatcherObj)

            ' Setting a WithEvents field to Nothing also detaches its Handles methods, so no
            ' events are relayed afterwards.
            _usbAddWatcherObj = Nothing
            _usbRemovedWatcherObj = Nothing

        End Sub

#Region " Properties "

        Public ReadOnly Property Monitoring As Boolean
            Get
                Return _monitoring
            End Get
        End Property

#End Region

#Region " Handle USB Added Event "

        ''' <summary>
        ''' Hanlde USB add event
        ''' </summary>
        Private Sub _usbAddWatcherObj_eventArrived(sender As Object, e As System.Management.EventArrivedEventArgs) Handles _usbAddWatcherObj.EventArrived
            ' ManagementEventWatcher raises EventArrived on a thread of its own, so _UsbAdd
            ' handlers do not run on the thread that created the watcher and must marshal any UI
            ' work themselves.
            RaiseEvent _UsbAdd(Me, New UsbWatcherEventArgs(e))
        End Sub

#End Region

#Region " Handle USB Removed Event "

        Private Sub _WatcherUsbRemoved_EventArrived(sender As Object, e As System.Management.EventArrivedEventArgs) Handles _usbRemovedWatcherObj.EventArrived
            ' Runs on the watcher's own thread, the same as the add handler.
            RaiseEvent _UsbRemoved(Me, New UsbWatcherEventArgs(e))
        End Sub

#End Region

#Region " EventArgs "

        Public Class UsbWatcherEventArgs
            Inherits System.EventArgs

            ''' <summary>
            ''' Holds the WMI event exactly as received; the affected device is found in the
            ''' TargetInstance property of its NewEvent.
            ''' </summary>
            Public EventArrivedEventArgs As EventArrivedEventArgs

            Public Sub New(arrivedEventArgs As EventArrivedEventArgs)
                EventArrivedEventArgs = arrivedEventArgs
            End Sub

        End Class

#End Region

    End Class

End Namespace
