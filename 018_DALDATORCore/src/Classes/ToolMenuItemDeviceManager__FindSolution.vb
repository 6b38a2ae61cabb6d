' Menu item bound to one IT instance. Its image is recomputed from that instance each time the
' state is set, and it is enabled only while FindSolutionRequired is True. Clicking calls
' FindSolution on the instance and returns True.
Namespace Classes
Public Class ToolMenuItemDeviceManager__FindSolution
    Inherits ToolMenuItemDeviceManagercore
    Private _T As INTERFACEs.IT

    ''' <summary>
    ''' The constructor reads T.DeviceManager, so a Nothing argument throws here. The later Nothing
    ''' checks matter only after Dispose clears the field.
    ''' </summary>
    Sub New(T As INTERFACEs.IT)
        MyBase.New(T.DeviceManager)

        _T = T
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
        _T = Nothing
    End Sub

    Protected Overrides Sub OnLanguageChanged(e As EventArgs.LanguageChangedEventArgs)
        MyBase.OnLanguageChanged(e)

        Dim defaultText As String = "Troubleshoot"
        Dim defaultToolTipText As String = "Troubleshoot"

        If e.Language IsNot Nothing Then
            defaultText = e.Language.Get(Enums.TranslateDeviceManager.menu_FindSolution, defaultText)
            defaultToolTipText = e.Language.Get(Enums.TranslateDeviceManager.menu_FindSolution_ToolTipText, defaultToolTipText)
        End If

        Text = defaultText
        SetToolTipText(defaultToolTipText)
    End Sub

    Protected Overrides Sub SetState()
        ' The image is set before the base state update runs.
        Image = Common.DeviceManager.Functions.DeviceManger.GetNotifyImageFrom(_T, True)     '<--die imagekeyname ergibt sich aus dem T
        MyBase.SetState()
    End Sub

    Public Overrides ReadOnly Property FunctionEnabled As Boolean
        Get
            If _T Is Nothing Then
                Return False
            End If

            Return _T.FindSolutionRequired
        End Get
    End Property

    Public Overrides Function FunctionMethod() As Boolean
        ' There is no Nothing check here; it relies on FunctionEnabled having returned True.
        _T.FindSolution()
        Return True
    End Function
End Class
End Namespace
