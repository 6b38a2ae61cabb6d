' Supplies two variants of the FTDI driver-update notice. Each constructor reclassifies its
' variant as Info, and each builds its text from the localized heading and the inherited _sUpdate
' value. The Warning variant shows one line, and the INFO variant adds a blank line and a tip
' asking the user to connect the device.
Namespace Common.DeviceManager.Notify.USB.FTDI
	Partial Public Module FTDI
		Partial Public MustInherit Class UsbDriverUpdateRecommended
			Public Class Warning
				Inherits USB.UsbDriverUpdateAvailable.Warning
				Public Sub New()
					' Overrides whatever type the base constructor set, so this variant is
					' reported as Info despite its class name.
					_type = Enums.TNotifyType.Info
				End Sub
#Region " Insert your the text what you want to show to user here "
				Public Overrides ReadOnly Property Message() As String
					Get
						Return String.Format("{0}: {1}", _message, _sUpdate)
					End Get
				End Property
				Protected Overrides Sub OnLanguageChanged(ByVal e As EventArgs.LanguageChangedEventArgs)
					MyBase.OnLanguageChanged(e)
					_message = "Driver update is recommended"

					If Language Is Nothing Then Return
					_message = Language.Get(Enums.TranslateDeviceManager.notify_UpdateRecommended, _message)
				End Sub
#End Region

			End Class
			Public MustInherit Class INFO
				Inherits USB.UsbDriverUpdateAvailable.INFO
				Private _message_tip As String
				Public Sub New()
					_type = Enums.TNotifyType.Info
				End Sub
#Region " Insert your the text what you want to show to user here "
				Public Overrides ReadOnly Property Message() As String
					Get
						' The inner Format rebuilds the Warning line, and vbCrLf fills {1} twice,
						' which leaves one empty line before the tip.
						Return String.Format("{0}{1}{1}{2}", String.Format("{0}: {1}", _message, _sUpdate), vbCrLf, _message_tip)
					End Get
				End Property
				Protected Overrides Sub OnLanguageChanged(ByVal e As EventArgs.LanguageChangedEventArgs)
					MyBase.OnLanguageChanged(e)
					_message = "Driver update is recommended"
					' Both English texts are set before the Language check, so they remain in
					' place when no Language is available.
					_message_tip = "Connect USB device to start troubleshooting"

					If Language Is Nothing Then Return
					_message = Language.Get(Enums.TranslateDeviceManager.notify_UpdateRecommended, _message)
					_message_tip = Language.Get(Enums.TranslateDeviceManager.notify_Connect2TroubleShoot, _message_tip)
				End Sub
#End Region
			End Class
		End Class
	End Module
End Namespace
