' Binds a wait-signal window to a device manager. Shown is False without a manager and otherwise
' follows RefreshBlocked, and each RefreshBlockedChanged event calls setState again. When the
' window is shown, its label gets the translated please-wait text.
Namespace Classes

    Partial Friend Class DeviceManagerNotifyWindow__WaitSignal__DeviceManager
        Inherits DeviceManagerNotifyWindow__WaitSignal__base

        Friend WithEvents _deviceManager As INTERFACEs.IDeviceManager

        Public Sub New(ByVal parent As Control, ByVal deviceManager As Core.INTERFACEs.IDeviceManager)
            MyBase.New(parent, deviceManager)
            Me._deviceManager = deviceManager
            ' setState runs once at construction, so the initial RefreshBlocked value applies
            ' without waiting for an event.
            Me.setState()
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            MyBase.Dispose(disposing)

            ' Setting the WithEvents field to Nothing after base disposal detaches the
            ' RefreshBlockedChanged handler.
            Me._deviceManager = Nothing
        End Sub

        Private Sub _deviceManager__RefreshBlockedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _deviceManager._RefreshBlockedChanged
            Me.setState()
        End Sub

        Public Overrides Sub OnShowing()
            MyBase.OnShowing()
            Dim pleaseWaitText As String = "Please wait"

            If DeviceManager__lng IsNot Nothing AndAlso _
               DeviceManager__lng.Language IsNot Nothing Then
                pleaseWaitText = DeviceManager__lng.Language.Get(Enums.TranslateDeviceManager.PleaseWait, pleaseWaitText)
            End If

            ' Example: with no language available the label reads Please wait..
            Me._label.Text = String.Format("{0}..", pleaseWaitText)
        End Sub

        Public Overrides Sub OnHiding()
            MyBase.OnHiding()
        End Sub

        Public Overrides ReadOnly Property Shown() As Boolean
            Get
                If Me._deviceManager Is Nothing Then
                    Return False
                Else
                    Return Me._deviceManager.RefreshBlocked
                End If
            End Get
        End Property

    End Class

End Namespace
