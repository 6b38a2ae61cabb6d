' Menu item that troubleshoots one notification for one item. It is enabled only when the manager,
' item and notification are all present, the notification can find solutions and it is enabled for
' that item. Clicking calls FindSolution on the item with the notification. Text and tooltip are
' reset on each language change, with English defaults.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Common.DeviceManager

Namespace Classes
    Public Class ToolMenuItemDeviceManager__FindSolution__Notify
        Inherits ToolMenuItemDeviceManagercore

        Private _T As IT
        Private _notify As IUserNotify
        Public Sub New(ByVal T As IT, ByVal notify As IUserNotify)
            MyBase.New(T.DeviceManager)

            Me.Image = Images.DeviceManger.Image_search_16

            _T = T
            _notify = notify
        End Sub

#Region "dispose"
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            MyBase.Dispose(disposing)
            ' After the references are cleared, FunctionEnabled returns False.
            _T = Nothing
            _notify = Nothing
        End Sub
#End Region

#Region "language"
        Protected Overrides Sub OnLanguageChanged(ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs)
            ' The base handler runs first, and the text set below then replaces whatever it set.
            MyBase.OnLanguageChanged(e)

            'Daten setzen
            Dim tText As String = "Troubleshoot this single notify"
            Dim tToolTipText As String = "Troubleshoots this single notify"
            If e.Language Is Nothing = False Then
                tText = e.Language.Get(Enums.TranslateDeviceManager.menu_Notify, tText)
                tToolTipText = e.Language.Get(Enums.TranslateDeviceManager.menu_Notify_ToolTipText, tToolTipText)
            End If
            Me.Text = tText
            SetToolTipText(tToolTipText)
        End Sub
#End Region

#Region "functions"
        Public Overrides ReadOnly Property FunctionEnabled() As Boolean
            Get
                ' Each missing reference returns False before _notify is dereferenced further
                ' down.
                If DeviceManager Is Nothing Then Return False
                If _T Is Nothing Then Return False
                If _notify Is Nothing Then Return False

                If _notify.CanFindSolution = False Then Return False

                ' The final answer comes from the notification for this specific item.
                Return _notify.NotifyEnabled(_T)
            End Get
        End Property

        Public Overrides Function FunctionMethod() As Boolean
            ' No null checks here; the result is True whatever FindSolution does.
            _T.FindSolution(_notify)
            Return True
        End Function
#End Region

    End Class
End Namespace
