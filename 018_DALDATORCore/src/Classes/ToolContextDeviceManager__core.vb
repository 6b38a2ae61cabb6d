' Base context menu bound to a device manager. It takes the manager at construction, applies the
' manager's language and closes itself whenever the manager raises _Refreshed. It moves to the
' control's thread when the event arrives from another thread.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Common.DeviceManager.Functions

Namespace Classes

    Public MustInherit Class ToolContextDeviceManager__core
        Inherits ToolContextMenuBase

        Protected WithEvents _deviceManager As IDeviceManager
        Public Sub New(ByVal deviceManager As IDeviceManager)
            MyBase.New()
            ' The check margin is hidden, and the language is applied only when a manager is
            ' given.
            Me.ShowCheckMargin = False
            _deviceManager = deviceManager
            If deviceManager Is Nothing = False Then SetLanguage(deviceManager.Language)
        End Sub

#Region "dispose"
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            MyBase.Dispose(disposing)
            ' Assigning Nothing to this WithEvents field also detaches the _Refreshed handler.
            _deviceManager = Nothing
        End Sub

#End Region

#Region "menu"
        Private Sub _deviceManager__Refreshed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _deviceManager._Refreshed
            closeMenu()
        End Sub
        ''' <summary>
        ''' When called from another thread, Invoke reruns this method on the control's thread,
        ''' where InvokeRequired is False. Errors from Close are only logged.
        ''' </summary>
        Private Sub closeMenu()
            If InvokeRequired = True Then
                Invoke(New Threading.ThreadStart(AddressOf closeMenu))
            Else
                Try
                    MyBase.Close(ToolStripDropDownCloseReason.AppClicked)
                Catch ex As Exception
                    DeviceManger.WriteError(ex.ToString)
                End Try
            End If
        End Sub
#End Region

    End Class
End Namespace
