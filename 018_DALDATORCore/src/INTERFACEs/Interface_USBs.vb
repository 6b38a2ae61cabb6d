' Declares the USB device collection, with devcon rescan, removal and update across its devices.
' It also declares a notification object that is itself an IUSB and reaches the whole collection
' through USBs.
Namespace INTERFACEs

    Public Interface IUSBCollection : Inherits ITCollection(Of IUSB)

#Region "DEVCON"

#Region "#RESCAN"

        Function Rescan() As DALDATOR.Core.Structures.ExeResponse

#End Region

#Region "#REMOVE"

        Function DevconRemove() As DALDATOR.Core.Structures.ExeResponse

#End Region

#Region "#UPDATE"

        Function DevconUpdateUSBs() As DALDATOR.Core.Structures.ExeResponse

#End Region

#End Region

        Overloads ReadOnly Property Installed As Boolean

    End Interface

    Public Interface IUSBCollectionNotification : Inherits ITCollectionNoitification, IUSB

        ReadOnly Property USBs As IUSBCollection

    End Interface

End Namespace
