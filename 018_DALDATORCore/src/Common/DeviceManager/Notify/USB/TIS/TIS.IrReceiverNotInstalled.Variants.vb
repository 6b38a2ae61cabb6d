' Adds Error and Warning forms of the IR receiver notice. Both share the base RegM00 test and are
' separated by IUSB.Presented, so at most one is enabled for a sender. Error, for a present
' device, reports single-installation solving. Warning, for an absent one, shows the heading, an
' empty line and the localized uninstall tip.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs

Namespace Common.DeviceManager.Notify.USB.TIS
	Partial Public Module TIS
		Partial Public MustInherit Class IrReceiverNotInstalled
			Inherits UsbPartNotInstalled
			Public Class [Error]
				Inherits TIS.IrReceiverNotInstalled
				Public Sub New()
					MyBase.New(TNotifyType.Error, True)
				End Sub
				Public Overrides Function NotifyEnabled(ByVal sender As Object) As Boolean
					If (MyBase.NotifyEnabled(sender) = False) Then Return False
					' The cast to IUSB happens only after the base has accepted the sender as a
					' TisUsb.
					If DirectCast(sender, IUSB).Presented = True Then
						Return True
					Else : Return False
					End If
				End Function
#Region " Insert your resolving code here "
				Public Overrides ReadOnly Property FindSolutionUses__singleInstallation() As Boolean
					Get
						Return True
					End Get
				End Property
#End Region
			End Class
			Public Class Warning
				Inherits TIS.IrReceiverNotInstalled
				Public Sub New()
					MyBase.New(TNotifyType.Warning, True)
				End Sub
				Public Overrides Function NotifyEnabled(ByVal sender As Object) As Boolean
					If (MyBase.NotifyEnabled(sender) = False) Then Return False
					If DirectCast(sender, IUSB).Presented = False Then
						Return True
					Else : Return False
					End If
				End Function
#Region " Insert your the text what you want to show to user here "
				Private _solutionTip As String
				Public Overrides ReadOnly Property Message() As String
					Get
						' {1} appears twice, so vbCrLf is inserted twice and the tip sits after a
						' blank line.
						Return String.Format("{0}{1}{1}{2}", MyBase.Message, vbCrLf, _solutionTip)
					End Get
				End Property
				Protected Overrides Sub OnLanguageChanged(ByVal e As EventArgs.LanguageChangedEventArgs)
					MyBase.OnLanguageChanged(e)
					_solutionTip = "Start troubleshooting to uninstall this USB device"

					If Language Is Nothing Then Return
					_solutionTip = Language.Get(TranslateDeviceManager.notify_Connect2Uninstall, _solutionTip)
				End Sub
#End Region

			End Class
		End Class
	End Module
End Namespace
