' Defines three FTDI timing checks that follow the UsbParamNotify pattern. isBadValue flags a
' setting that differs from its target, and the last condition is always True, so a bad value
' alone raises the warning. FindSolution writes the target back onto the FtdiUsb sender, and
' Message fills the base "{0} not set to minimum" text with the setting's label. The targets are
' LatencyTimer 1, MinReadTimeout 0 and MinWriteTimeout 0.
Imports DALDATOR.Core.Classes

Namespace Common.DeviceManager.Notify.USB.FTDI
	Partial Public Module FTDI
		Partial Public MustInherit Class UsbParamNotify
			Inherits UsbPartNotInstalled
			Public Class WaitTimeNotSetToMinimum
				Inherits UsbParamNotify
				Public Sub New()
					MyBase.New(Enums.TNotifyType.Warning, Enums.TNotify.Usb_FTDI_WaitTimeNotSetToMinimum)
				End Sub
#Region " isBadValue "
				''' <summary>
				''' True for any LatencyTimer other than 1: for example, 16 counts as bad and 1 does
				''' not.
				''' </summary>
				Default Protected Overrides ReadOnly Property isBadValue(ByVal ftdiUsb As Classes.FtdiUsb) As Boolean
					Get
						Return (ftdiUsb.LatencyTimer = 1) = False
					End Get
				End Property
#End Region

#Region " findSolutionRequired condition "
				''' <summary>
				''' Always True, so NotifyEnabled in UsbParamNotify reduces to the isBadValue test
				''' for this setting.
				''' </summary>
				Protected Overrides ReadOnly Property findSolutionRequired__lastCondition(ByVal ftdiUsb As Classes.FtdiUsb) As Boolean
					Get
						Return True
					End Get
				End Property
#End Region

#Region " Insert your resolving code here "
				Public Overrides Sub FindSolution(ByVal sender As Object, ByVal e As EventArgs.NotifyFindSolutionEventArgs)
					' Senders that are not FtdiUsb are ignored without an error, and the event
					' arguments are never read.
					If TypeOf sender Is FtdiUsb Then DirectCast(sender, FtdiUsb).LatencyTimer = 1
				End Sub
#End Region

#Region " Insert your the text what you want to show to user here "
				Public Overrides ReadOnly Property Message() As String
					Get
						' With the English base text this gives "Wait time not set to minimum". A
						' translated base text must keep its {0} placeholder and use no higher
						' index, or String.Format throws.
						Return String.Format(MyBase.Message, "Wait time")
					End Get
				End Property
#End Region

			End Class

			Public Class MinReadTimeoutNotSetToZero
				Inherits UsbParamNotify
				Public Sub New()
					MyBase.New(Enums.TNotifyType.Warning, Enums.TNotify.USB_FTDI_MinReadTimeoutNotSetToZero)
				End Sub
#Region " isBadValue "
				Default Protected Overrides ReadOnly Property isBadValue(ByVal ftdiUsb As Classes.FtdiUsb) As Boolean
					Get
						' True whenever MinReadTimeout is anything but 0, so even a value of 1
						' raises the warning.
						Return (ftdiUsb.MinReadTimeout = 0) = False
					End Get
				End Property
#End Region

#Region " findSolutionRequired condition "
				Protected Overrides ReadOnly Property findSolutionRequired__lastCondition(ByVal ftdiUsb As Classes.FtdiUsb) As Boolean
					Get
						Return True
					End Get
				End Property
#End Region

#Region " Insert your resolving code here "
				Public Overrides Sub FindSolution(ByVal sender As Object, ByVal e As EventArgs.NotifyFindSolutionEventArgs)
					If TypeOf sender Is FtdiUsb Then DirectCast(sender, FtdiUsb).MinReadTimeout = 0
				End Sub
#End Region

#Region " Insert your the text what you want to show to user here "
				Public Overrides ReadOnly Property Message() As String
					Get
						Return String.Format(MyBase.Message, "Read timeout")
					End Get
				End Property
#End Region

			End Class

			Public Class MinWriteTimeoutNotSetToZero
				Inherits UsbParamNotify
				Public Sub New()
					MyBase.New(Enums.TNotifyType.Warning, Enums.TNotify.USB_FTDI_MinWriteTimeoutNotSetToZero)
				End Sub
#Region " isBadValue "
				Default Protected Overrides ReadOnly Property isBadValue(ByVal ftdiUsb As Classes.FtdiUsb) As Boolean
					Get
						' Same rule as the read timeout: only 0 passes.
						Return (ftdiUsb.MinWriteTimeout = 0) = False
					End Get
				End Property
#End Region

#Region " findSolutionRequired condition "
				Protected Overrides ReadOnly Property findSolutionRequired__lastCondition(ByVal ftdiUsb As Classes.FtdiUsb) As Boolean
					Get
						Return True
					End Get
				End Property
#End Region

#Region " Insert your resolving code here "
				Public Overrides Sub FindSolution(ByVal sender As Object, ByVal e As EventArgs.NotifyFindSolutionEventArgs)
					If TypeOf sender Is FtdiUsb Then DirectCast(sender, FtdiUsb).MinWriteTimeout = 0
				End Sub
#End Region

#Region " Insert your the text what you want to show to user here "
				Public Overrides ReadOnly Property Message() As String
					Get
						Return String.Format(MyBase.Message, "Write timeout")
					End Get
				End Property
#End Region

			End Class
		End Class
	End Module
End Namespace
