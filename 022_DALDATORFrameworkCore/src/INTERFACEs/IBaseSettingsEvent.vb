' Declares loaded and saving settings events. Each has an On method that takes only the
' SettingsEventArgs, so the sender the event carries must come from the implementer, and a
' delegate type whose signature matches that On method.
Imports DALDATOR.Framework.Core.EventArgs

Namespace INTERFACEs
    Public Interface IBaseSettingsEvent

        Event _ESettingsLoaded(ByVal sender As Object, ByVal e As SettingsEventArgs)
        Sub OnSettingsLoaded(ByVal e As SettingsEventArgs)
        Delegate Sub OnSettingsLoadedDelegate(ByVal e As SettingsEventArgs)

        Event _ESettingsSaving(ByVal sender As Object, ByVal e As SettingsEventArgs)
        Sub OnSettingsSaving(ByVal e As SettingsEventArgs)
        Delegate Sub OnSettingsSavingDelegate(ByVal e As SettingsEventArgs)

    End Interface
End Namespace
