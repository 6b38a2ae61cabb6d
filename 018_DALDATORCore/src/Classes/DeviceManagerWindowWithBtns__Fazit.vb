' Declares a friend class inheriting DeviceManagerWindowWithBtns, with an empty body.
Namespace Classes
    Friend Class DeviceManagerWindowWithBtns__Fazit
        Inherits DeviceManagerWindowWithBtns

    End Class

End Namespace
