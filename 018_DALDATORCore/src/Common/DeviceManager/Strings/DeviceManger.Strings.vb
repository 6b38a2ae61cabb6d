' Holds shared string values for device-manager code: operating-system tags, an "All" tag, a
' driver package file name, USB driver folder names, architecture tags and FindSolution key names.
' As module fields, they can be used without qualification wherever the namespace is imported.
Namespace Common.DeviceManager.Strings

    Public Module DeviceManger

        Public String_OS_XP As String = "XP"
        Public String_OS_VISTA As String = "VISTA"
        Public String_OS_W7 As String = "W7"
        Public String_OS_W8 As String = "W8"
        Public String_OS_W81 As String = "W81"
        Public String_OS_W10 As String = "W10"

        Public String_OS_All As String = "All"

        Public String_driverPackage_Txt As String = "DriverPackage.txt"
        ''' <summary>
        ''' Same folder name that Paths.DeviceManger.Apps is built from.
        ''' </summary>
        Public String_usbDrivers As String = "usb drivers"
        ''' <summary>
        ''' Differs from String_usbDrivers only by the " (user)" suffix.
        ''' </summary>
        Public String_usbDrivers_user As String = "usb drivers (user)"
        ''' <summary>
        ''' The two architecture tags differ only in their digits.
        ''' </summary>
        Public String_x86 As String = "x86"
        Public String_x64 As String = "x64"

        ''' <summary>
        ''' The two FindSolution names are used as literal text and have no format placeholders,
        ''' unlike FindSolution__0__1.
        ''' </summary>
        Public FindSolution__singleNotify__ As String = "FindSolution__singleNotify__"
        Public FindSolution__allNotifyList__ As String = "FindSolution__allNotifyList__"
        ''' <summary>
        ''' String.Format pattern: arguments "A" and "B" give "FindSolution__A__B".
        ''' </summary>
        Public FindSolution__0__1 As String = "FindSolution__{0}__{1}"


    End Module

End Namespace
