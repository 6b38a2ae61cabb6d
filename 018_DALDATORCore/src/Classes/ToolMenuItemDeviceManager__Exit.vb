' Menu item that closes the device manager, bound to Alt+F4. It is enabled only while the
' top-level control of the manager's InvokableControl is a visible Form. FunctionMethod calls
' DeviceManager.Exit and returns False.
Namespace Classes
Public Class ToolMenuItemDeviceManager__Exit
    Inherits ToolMenuItemDeviceManagercore

    Sub New(deviceManager As INTERFACEs.IDeviceManager)
        MyBase.New(deviceManager)
        SetShortCutKeys(Keys.F4 Or Keys.Alt)
    End Sub

    Protected Overrides Sub OnLanguageChanged(e As EventArgs.LanguageChangedEventArgs)
        MyBase.OnLanguageChanged(e)

        Dim defaultText As String = "Close"
        Dim defaultToolTipText As String = "Closes device manager"

        If e.Language IsNot Nothing Then
            defaultText = e.Language.Get(Enums.TranslateDeviceManager.menu_Exit, defaultText)
            defaultToolTipText = e.Language.Get(Enums.TranslateDeviceManager.menu_Exit_ToolTipText, defaultToolTipText)
        End If

        Text = defaultText
        SetToolTipText(defaultToolTipText)
    End Sub

    ''' <summary>
    ''' Replaces the base state update without calling it, so FunctionEnabled alone decides Enabled.
    ''' </summary>
    Protected Overrides Sub SetState()
        Enabled = FunctionEnabled
    End Sub

    Public Overrides ReadOnly Property FunctionEnabled As Boolean
        Get
            If DeviceManager Is Nothing Then
                Return False

            ElseIf DeviceManager.InvokableControl Is Nothing Then
                Return False

            ElseIf TypeOf DeviceManager.InvokableControl.TopLevelControl Is Form = False Then
                Return False
            Else
                Return DeviceManager.InvokableControl.TopLevelControl.Visible
            End If
        End Get
    End Property

    ''' <summary>
    ''' Exit is called unconditionally here; FunctionEnabled has already required a visible Form.
    ''' </summary>
    Public Overrides Function FunctionMethod() As Boolean
        DeviceManager.Exit()
        Return False
    End Function
End Class
End Namespace
