Namespace Common.DeviceManager.Notify.USB.FTDI
    Partial Public Module FTDI

        ''' <summary>
        ''' Has no members and can only serve as a base class.
        ''' </summary>
        Partial Public MustInherit Class UsbDriverUpdateRecommended
        End Class

    End Module
End Namespace
