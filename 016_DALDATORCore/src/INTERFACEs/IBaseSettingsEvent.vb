' Groups the settings hooks into two matching sets, loaded and saving. Each set has an event, a
' method that takes only the event data, and a delegate.
Namespace INTERFACEs
    ''' <summary>
    ''' Loaded and Saving both carry SettingsEventArgs.
    ''' </summary>
    Public Interface IBaseSettingsEvent

        Event _ESettingsLoaded(ByVal sender As Object, ByVal e As EventArgs.SettingsEventArgs)
        Sub OnSettingsLoaded(ByVal e As EventArgs.SettingsEventArgs)
        ''' <summary>
        ''' This delegate has the same signature as OnSettingsLoaded, so it can point at that
        ''' method.
        ''' </summary>
        Delegate Sub OnSettingsLoadedDelegate(ByVal e As EventArgs.SettingsEventArgs)

        Event _ESettingsSaving(ByVal sender As Object, ByVal e As EventArgs.SettingsEventArgs)
        Sub OnSettingsSaving(ByVal e As EventArgs.SettingsEventArgs)
        Delegate Sub OnSettingsSavingDelegate(ByVal e As EventArgs.SettingsEventArgs)

    End Interface
End Namespace
