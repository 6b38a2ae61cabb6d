' Declares device lifecycle notifications for the obsolete model: opened, settings changed and
' closed. Each comes as a trio of delegate, event and public On method with the same argument
' type, on top of the timeout events inherited from ITimeOutEvents.
Namespace Obsolete.INTERFACEs
    Public Interface IDeviceEvents
        Inherits DALDATOR.Core.INTERFACEs.ITimeOutEvents
        '*************
        '**Interface
        '*************
        Delegate Sub OnDeviceOpenedDelegate(ByVal e As DALDATOR.Core.Obsolete.EventArgs.DeviceEventArgs)
        Event _EDeviceOpened(ByVal sender As Object, ByVal e As DALDATOR.Core.Obsolete.EventArgs.DeviceEventArgs)
        Sub OnDeviceOpened(ByVal e As DALDATOR.Core.Obsolete.EventArgs.DeviceEventArgs)

        Delegate Sub OnDeviceSettingsChangedDelegate(ByVal e As DALDATOR.Core.Obsolete.EventArgs.DeviceSettingsChangedEventArgs)
        ''' <summary>
        ''' Settings changes use DeviceSettingsChangedEventArgs, while opened and closed share
        ''' DeviceEventArgs.
        ''' </summary>
        Event _EDeviceSettingsChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.Obsolete.EventArgs.DeviceSettingsChangedEventArgs)
        Sub OnDeviceSettingsChanged(ByVal e As DALDATOR.Core.Obsolete.EventArgs.DeviceSettingsChangedEventArgs)

        Delegate Sub OnDeviceClosedDelegate(ByVal e As DALDATOR.Core.Obsolete.EventArgs.DeviceEventArgs)
        Event _EDeviceClosed(ByVal sender As Object, ByVal e As DALDATOR.Core.Obsolete.EventArgs.DeviceEventArgs)
        Sub OnDeviceClosed(ByVal e As DALDATOR.Core.Obsolete.EventArgs.DeviceEventArgs)
    End Interface
End Namespace
