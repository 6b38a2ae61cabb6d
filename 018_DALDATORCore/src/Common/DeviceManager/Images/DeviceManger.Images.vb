' Shared icons for the device manager user interface. Each field is read from the project
' resources once, on first use of the module. The same Bitmap instance is then handed to every
' caller, so disposing of one or drawing onto it affects all its users.
Namespace Common.DeviceManager.Images

    Public Module DeviceManger

        ''' <summary>
        ''' My.Resources builds a new Bitmap on every property read, so keeping each one in a field
        ''' avoids loading it again on every use.
        ''' </summary>
        Public Image_USB_16 As Bitmap = My.Resources.usb_16
        Public Image_USB_notInstalled_16 As Bitmap = My.Resources.usb_notInstalled_16
        Public Image_USB_notInstalled_disabled_16 As Bitmap = My.Resources.usb_notInstalled_disabled_16
        Public Image_USB_notPresented_16 As Bitmap = My.Resources.usb_notPresented_16
        Public Image_USB_presented_16 As Bitmap = My.Resources.usb_presented_16

        ''' <summary>
        ''' The field name (empy) and the resource name (empty_16) differ here, so search by the
        ''' resource name when renaming.
        ''' </summary>
        Public Image_empy_16 As Bitmap = My.Resources.empty_16
        Public Image_pc_16 As Bitmap = My.Resources.monitor_16
        Public Image_setup_16 As Bitmap = My.Resources.setup_16

        Public Image_warning_16 As Bitmap = My.Resources.warning_16
        Public Image_warning_disabled_16 As Bitmap = My.Resources.warning_disabled_16
        Public Image_error_16 As Bitmap = My.Resources.error_16
        Public Image_error_disabled_16 As Bitmap = My.Resources.error_disabled_16

        ''' <summary>
        ''' Image_off_16 holds the deactivated variant of the present-USB icon, not a resource named
        ''' off.
        ''' </summary>
        Public Image_off_16 As Bitmap = My.Resources.usb_presented_deactivated_16
        Public Image_info_16 As Bitmap = My.Resources.info_16
        Public Image_ok_16 As Bitmap = My.Resources.ok_16
        Public Image_remove_16 As Bitmap = My.Resources.remove_16
        Public Image_search_16 As Bitmap = My.Resources.search_16
        Public Image_restart_16 As Bitmap = My.Resources.restart_16
        Public Image_open_16 As Bitmap = My.Resources.open_16
        Public Image_console_16 As Bitmap = My.Resources.console_16
        Public Image_refresh_16 As Bitmap = My.Resources.refresh_16

        Public Image_add_16 As Bitmap = My.Resources.add_16
        Public Image_settings_16 As Bitmap = My.Resources.settings_16
        Public Image_continue_16 As Bitmap = My.Resources.continue_16

        Public Image_question_48 As Bitmap = My.Resources.question_48
        Public Image_warning_48 As Bitmap = My.Resources.warning_48
        Public Image_info_48 As Bitmap = My.Resources.info_48
        ''' <summary>
        ''' This entry sits among the _48 entries but loads a _16 resource.
        ''' </summary>
        Public Image_info_disabled_16 As Bitmap = My.Resources.info_disabled_16
        Public Image_error_48 As Bitmap = My.Resources.error_48
        Public Image_ok_48 As Bitmap = My.Resources.ok_48
        Public Image_rebootRequired_48 As Bitmap = My.Resources.rebootRequired_48

        Public Image_phone_16 As Bitmap = My.Resources.phone_16

    End Module

End Namespace
