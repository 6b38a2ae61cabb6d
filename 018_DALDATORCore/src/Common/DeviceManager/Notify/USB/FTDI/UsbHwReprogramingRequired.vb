' Raises an Error notice that the USB device needs reprogramming when an IUSB sender is not
' installed and its PID is one of five listed values. The result is stored in
' _bGenericNotifyEnabled. The check is skipped whenever that flag is already set after the base
' call, and Message returns the localized heading.
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums

Namespace Common.DeviceManager.Notify.USB.FTDI
	Partial Public Module FTDI
		Public Class UsbHwReprogramingRequired
			Inherits TNotifyData
#Region " Data "
			Public Sub New()
				MyBase.New(TNotifyType.Error, TNotifyOwner.USB, TNotify.USB_ReprogramingRequired, New TNotifyOwner() {TNotifyOwner.USB_DeviceDesc, TNotifyOwner.USB_HARDWARE, TNotifyOwner.USB_hwProvider, TNotifyOwner.USB_ID, TNotifyOwner.USB_Param1, TNotifyOwner.USB_Param2, TNotifyOwner.USB_Param3, TNotifyOwner.USB_DRIVER, TNotifyOwner.USB_infx}, False)
			End Sub
#End Region

#Region " Insert your resource name and condition where you want resource showed to user "
			Public Overrides Function NotifyEnabled(ByVal sender As Object) As Boolean
				' The base result is not used; only the flag read on the next line decides whether
				' to continue.
				MyBase.NotifyEnabled(sender)
				' This return is outside the Try, so the flag stays True rather than being
				' overwritten.
				If (_bGenericNotifyEnabled) Then Return False
				Try
					If TypeOf sender IsNot IUSB Then Return False

					With DirectCast(sender, IUSB)
						' An installed device never gets this notice, whatever its PID.
						If (.Installed) Then Return False
						Select Case .PID
							' PIDs are matched as strings against these five values, and any other
							' PID gives False.
							Case "BE60", "BE61", "BE62", "F60B", "84B8"
								Dim os As OperationSystemType = Properties.DeviceManger.OP
								Return True
							Case Else : Return False
						End Select
					End With
				Finally
					_bGenericNotifyEnabled = NotifyEnabled
				End Try
			End Function
#End Region

#Region " Insert your resolving code here "
			Public Overrides Sub FindSolution(ByVal sender As Object, ByVal e As EventArgs.NotifyFindSolutionEventArgs)
			End Sub
#End Region

#Region " Insert your the text what you want to show to user here "
			Public Overrides ReadOnly Property Message() As String
				Get
					Return _message
				End Get
			End Property
			Protected Overrides Sub OnLanguageChanged(ByVal e As EventArgs.LanguageChangedEventArgs)
				MyBase.OnLanguageChanged(e)
				_message = "Reprogramming is required"

				If Language Is Nothing Then Return
				_message = Language.Get(TranslateDeviceManager.notify_ReprogramingRequired, _message)
			End Sub
#End Region

		End Class
	End Module
End Namespace
