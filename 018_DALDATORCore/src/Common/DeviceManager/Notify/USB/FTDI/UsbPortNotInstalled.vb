' Base class for the FTDI port notices. The constructor sets the owner, notify ID and influenced
' parts, and NotifyEnabled reports a problem when any of three port registry keys is missing. The
' localized heading becomes Message, and the Error and Warning subclasses split this result by
' device presence.
Imports DALDATOR.Core.Enums

Namespace Common.DeviceManager.Notify.USB.FTDI
	Partial Public Module FTDI
		Partial Public MustInherit Class UsbPortNotInstalled
			Inherits UsbPartNotInstalled
			Public Sub New(ByVal type As TNotifyType, _
			  ByVal canFindSolution As Boolean)
				MyBase.New(type, canFindSolution)
				Me._owner = TNotifyOwner.USB
				Me._notify = TNotify.USB_FTDI_PortNotInstalled
				Me._influencedNodeArray = New TNotifyOwner() {TNotifyOwner.USB_DeviceDesc _
				  , TNotifyOwner.USB_DRIVER _
				  , TNotifyOwner.USB_infx _
				  , TNotifyOwner.USB_Param1 _
				  , TNotifyOwner.USB_Param2 _
				  , TNotifyOwner.USB_Param3}
			End Sub
#Region " Insert your resource name and condition where you want resource showed to user "
			Public Overrides Function NotifyEnabled(ByVal sender As Object) As Boolean
				' A False from the base returns before the Try, which leaves
				' _bGenericNotifyEnabled unchanged.
				If (MyBase.NotifyEnabled(sender) = False) Then Return False
				Try
					If TypeOf sender IsNot Classes.FtdiUsb Then Return False
					With DirectCast(sender, Classes.FtdiUsb)
						' OrElse stops at the first missing key. For example, RegPORT and
						' RegPortDriverInfo present with RegPortSettings absent still gives True.
						If .FtdiRegistries.RegPORT.HKeyExists = False OrElse _
						   .FtdiRegistries.RegPortDriverInfo.HKeyExists = False OrElse _
						   .FtdiRegistries.RegPortSettings.HKeyExists = False Then Return True
					End With
					Return False
				Finally
					' NotifyEnabled here is the implicit return variable, so the flag gets the
					' value just returned, or False if a key check throws.
					_bGenericNotifyEnabled = NotifyEnabled
				End Try
			End Function
#End Region

#Region " Insert your resolving code here "
			Public Overrides Sub FindSolution(ByVal sender As Object, ByVal e As EventArgs.NotifyFindSolutionEventArgs)
				MyBase.FindSolution(sender, e)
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
				_message = "FTDI PORT part not installed"

				If Language Is Nothing Then Return
				_message = Language.Get(TranslateDeviceManager.notify_FtdiPortNotInstalled, _message)
			End Sub
#End Region

		End Class
	End Module
End Namespace
