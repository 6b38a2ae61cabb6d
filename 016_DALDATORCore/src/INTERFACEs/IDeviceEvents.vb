Namespace INTERFACEs
    ''' <summary>
    ''' Timeout events come from ITimeOutEvents.
    ''' </summary>
    Public Interface IDeviceEvents
        Inherits ITimeOutEvents

        'If you declare your WithEvents variable as type IClass, VB.Net doesn't know whether IClass will contain any events
        'Consequently, IClass cannot expose any WithEvents functionality, and the WithEvents variable must have type "Class".
        'But, as soon as you declare your WithEvents variable as type Class, you lock yourself specifically in to Class's implementation of IClass
        Event _EDeviceOpened(sender As Object, e As EventArgs.DeviceEventArgs)
        ''' <summary>
        ''' Each event has an On... method that raises it and a delegate that takes only the event
        ''' data.
        ''' </summary>
        Sub OnDeviceOpened(e As EventArgs.DeviceEventArgs)
        Delegate Sub OnDeviceOpenedDelegate(e As EventArgs.DeviceEventArgs)

        ''' <summary>
        ''' The setting that changed is carried in the event data's ChangedSetting.
        ''' </summary>
        Event _EDeviceSettingsChanged(sender As Object, e As EventArgs.DeviceSettingsChangedEventArgs)
        Sub OnDeviceSettingsChanged(e As EventArgs.DeviceSettingsChangedEventArgs)
        Delegate Sub OnDeviceSettingsChangedDelegate(e As EventArgs.DeviceSettingsChangedEventArgs)

        Event _EDeviceClosed(sender As Object, e As EventArgs.DeviceEventArgs)
        Sub OnDeviceClosed(e As EventArgs.DeviceEventArgs)
        Delegate Sub OnDeviceClosedDelegate(e As EventArgs.DeviceEventArgs)



    End Interface
End Namespace
