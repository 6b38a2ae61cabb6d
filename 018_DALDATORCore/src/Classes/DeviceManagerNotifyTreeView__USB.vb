' Declares a friend class in the Classes namespace with an empty body.
Namespace Classes
    Friend Class DeviceManagerNotifyTreeView__USB

    End Class
End Namespace
