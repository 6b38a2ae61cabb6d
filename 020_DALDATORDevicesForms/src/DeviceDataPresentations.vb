' Defines a settings type whose stream save and load overrides only call the base presentation
' settings, and a presentation built on that settings type that watches changes of its parent
' control.
Namespace DALDATOR.Devices.Forms
    Class SettingsExEx
        Inherits Settings.DevicePresentationSettings

        Sub New()
        End Sub

        Public Overrides Sub SaveToStream(e As FileStreamSaveEventArgs)
            MyBase.SaveToStream(e)
        End Sub

        Public Overrides Sub LoadBeginFromStream(e As FileStreamLoadBeginEventArgs)
            MyBase.LoadBeginFromStream(e)
        End Sub

        Public Overrides Sub LoadFromStream(e As FileStreamLoadingEventArgs)
            MyBase.LoadFromStream(e)
        End Sub

    End Class

    Friend Class DevicePresentationEx
        Inherits DevicePresentation

        Sub New(p As Object)
            ' The argument is cast to Control, so a non-null object of another type throws here,
            ' and each instance gets its own new SettingsExEx.
            MyBase.New(CType(p, Control), New SettingsExEx)
        End Sub

        Public Overrides Property Parent As Control
            Get
                Return MyBase.Parent
            End Get
            Set(value As Control)
                ' Assigning the same parent again does nothing; a change to a
                ' DeviceParameterComboBox stops in an attached debugger before the base setter
                ' runs.
                If Not Parent Is value Then
                    If TypeOf value Is DeviceParameterComboBox AndAlso Debugger.IsAttached Then
                        Debugger.Break()
                    End If
                    MyBase.Parent = value
                End If
            End Set
        End Property

    End Class
End Namespace
