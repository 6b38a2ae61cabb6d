' Base class for FTDI parameter checks, whose subclasses supply isBadValue and a final condition.
' NotifyEnabled enables the warning only when the sender is an FtdiUsb, the value is bad and that
' condition holds. The constructor always passes True for solution support along with a fixed list
' of influenced parts, and Message returns a "{0}" template that subclasses fill with the setting
' name.
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.Enums

Namespace Common.DeviceManager.Notify.USB.FTDI
	Partial Public Module FTDI
		Partial Public MustInherit Class UsbParamNotify
			Inherits UsbPartNotInstalled
			Public Sub New(ByVal type As TNotifyType, _
			  ByVal notify As TNotify)
				MyBase.New(type, True)
				Me._owner = TNotifyOwner.USB
				Me._notify = notify
				' Unlike the port and bus lists, this one includes USB_HARDWARE but not USB_DRIVER
				' or USB_infx.
				Me._influencedNodeArray = New TNotifyOwner() {TNotifyOwner.USB_DeviceDesc _
				  , TNotifyOwner.USB_HARDWARE _
				  , TNotifyOwner.USB_Param1 _
				  , TNotifyOwner.USB_Param2 _
				  , TNotifyOwner.USB_Param3}
			End Sub
			Default Protected MustOverride ReadOnly Property isBadValue(ByVal ftdiUsb As FtdiUsb) As Boolean
			Protected MustOverride ReadOnly Property findSolutionRequired__lastCondition(ByVal ftdiUsb As FtdiUsb) As Boolean
#Region " Insert your resource name and condition where you want resource showed to user "
			Public Overrides Function NotifyEnabled(ByVal sender As Object) As Boolean
				' The base result is not used. The flag checked next decides, and returning there
				' skips the Try, so the flag is left as it was.
				MyBase.NotifyEnabled(sender)
				If (_bGenericNotifyEnabled) Then Return False
				Try
					If TypeOf sender IsNot Classes.FtdiUsb Then Return False
					With DirectCast(sender, Classes.FtdiUsb)
						If (Me.isBadValue(sender) = False) Then Return False
						Return findSolutionRequired__lastCondition(sender)
					End With
				Finally
					' Records the result of this call, including the early False for a non-FtdiUsb
					' sender.
					_bGenericNotifyEnabled = NotifyEnabled
				End Try
			End Function
#End Region

#Region " Insert your the text what you want to show to user here "
			Public Overrides ReadOnly Property Message() As String
				Get
					Return _message
				End Get
			End Property
			Protected Overrides Sub OnLanguageChanged(ByVal e As EventArgs.LanguageChangedEventArgs)
				MyBase.OnLanguageChanged(e)
				_message = "{0} not set to minimum"

				If Language Is Nothing Then Return
				_message = Language.Get(TranslateDeviceManager.notify_NotSet2Min, _message)
			End Sub
#End Region

		End Class
	End Module
End Namespace
