Namespace Common.DeviceManager.Notify.USB.FTDI
    Public Module FTDI

        ''' <summary>
        ''' Has no members and can only serve as a base class.
        ''' </summary>
        Public MustInherit Class UsbDriverUpdateRecommended
        End Class

    End Module
End Namespace
