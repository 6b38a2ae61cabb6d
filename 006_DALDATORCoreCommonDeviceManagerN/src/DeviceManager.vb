' Defines three warning notifications that a device manager can raise: reboot required, Windows
' update installer busy, and administrative rights required. Each derives from TNotifyData and
' decides whether it is active by reading one flag from the sender, used as an IDeviceManager.
' Message text is rebuilt in OnLanguageChanged, with English defaults when no Language is set.
' Only the reboot notice acts in FindSolution: it asks the user and reboots on the control's
' thread.
Option Explicit On

Imports DALDATOR.Core.Enums

#Region "DeviceManager"
Public Module DeviceManager
    ''' <summary>
    ''' if device manager want reboot or sometime 
    ''' </summary>
    Public Class RebootRequired : Inherits Classes.TNotifyData
        Public Sub New()
            MyBase.New(TNotifyType.Warning, TNotifyOwner.Fazit, TNotify.Fazit_RebootRequired, {}, True)
        End Sub
        Public Overrides Function NotifyEnabled(sender As Object) As Boolean
            ' The sender must implement IDeviceManager, because the implicit conversion is checked
            ' at run time and the flag is read straight from it.
            Dim dm As INTERFACEs.IDeviceManager = sender
            Return dm.RebootRequired
        End Function
        Public Overrides Sub FindSolution(sender As Object, e As EventArgs.NotifyFindSolutionEventArgs)
            ' Any other sender leaves e unchanged.
            If TypeOf sender Is INTERFACEs.IDeviceManager Then
                Dim dm As INTERFACEs.IDeviceManager = DirectCast(sender, INTERFACEs.IDeviceManager)
                ' Button2 makes "No" the default answer, so no reboot starts unless Yes is chosen.
                If dm.ForceShowMessage(_msgForceShowMessage, MsgBoxStyle.Exclamation, MessageBoxButtons.YesNo, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    ' The device manager must also implement IT. Invoke runs Reboot on the
                    ' control's thread and blocks until it returns.
                    If DirectCast(dm, INTERFACEs.IT).InvokableControl.InvokeRequired Then
                        DirectCast(dm, INTERFACEs.IT).InvokableControl.Invoke(New System.Threading.ThreadStart(AddressOf dm.Reboot))
                    Else
                        dm.Reboot()
                    End If
                End If
                ' Set whether the user answered Yes or No, and no device manager refresh is
                ' requested.
                e.MessageHandled = True 'allways true, because you have the yes/no option!
                e.RefreshDeviceManagerRequired = False
            End If
        End Sub
        Public Overrides ReadOnly Property Message As String
            Get
                Return _message
            End Get
        End Property
        Protected Overrides Sub OnLanguageChanged(e As EventArgs.LanguageChangedEventArgs)
            MyBase.OnLanguageChanged(e)
            ' The defaults are reset on every call, so without a Language, or for keys
            ' Language.Get cannot resolve, the English text remains.
            _message = "Reboot is required"
            Dim caption As String = "PC must be rebooted"
            Dim rebootnow As String = "Reboot PC now?"
            If Not Language Is Nothing Then
                _message = Language.Get(Enums.TranslateDeviceManager.notify_RebootRequired, _message)
                caption = Language.Get(Enums.TranslateDeviceManager.RebootRequired, caption)
                rebootnow = Language.Get(Enums.TranslateDeviceManager.RebootNow, rebootnow)
            End If
            ' {1} is used twice, which leaves a blank line, giving "PC must be rebooted.", an
            ' empty line, then "Reboot PC now?".
            _msgForceShowMessage = String.Format("{0}.{1}{1}{2}", caption, vbCrLf, rebootnow)
        End Sub
        ''' <summary>
        ''' Dialog text for FindSolution, set only by OnLanguageChanged and Nothing until that first
        ''' runs.
        ''' </summary>
        Private _msgForceShowMessage As String
    End Class

    ''' <summary>
    ''' Message if the Windows update installer is busy
    ''' </summary>
    Public Class WindowsupdateInstallerBusy : Inherits Classes.TNotifyData
        Public Sub New()
            MyBase.New(TNotifyType.Warning, TNotifyOwner.Fazit, TNotify.Fazit_WindowsupdateInstallerIsBusy, {}, False)
        End Sub
        Public Overrides Function NotifyEnabled(sender As Object) As Boolean
            Dim dm As INTERFACEs.IDeviceManager = sender
            Return dm.WindowsupdateInstallerBusy
        End Function
        ''' <summary>
        ''' No automatic solution exists, so e is left untouched.
        ''' </summary>
        Public Overrides Sub FindSolution(sender As Object, e As EventArgs.NotifyFindSolutionEventArgs)
            'nothing to do
        End Sub
        Public Overrides ReadOnly Property Message As String
            Get
                Return _message
            End Get
        End Property
        Protected Overrides Sub OnLanguageChanged(e As EventArgs.LanguageChangedEventArgs)
            MyBase.OnLanguageChanged(e)
            _message = "Windows update installer is busy"
            ' Same fallback scheme as the reboot notice: the English default stands unless a
            ' Language supplies a translation.
            If Not Language Is Nothing Then _message = Language.Get(Enums.TranslateDeviceManager.notify_WindowsupdateInstallerBusy, _message)
        End Sub
    End Class

    ''' <summary>
    ''' Message if Administrative Rights are required
    ''' </summary>
    Public Class AdminRightsRequired : Inherits Classes.TNotifyData
        Public Sub New()
            MyBase.New(TNotifyType.Warning, TNotifyOwner.Fazit, TNotify.Fazit_AdminRightsRequired, {}, False)
        End Sub
        Public Overrides Function NotifyEnabled(sender As Object) As Boolean
            Dim dm As INTERFACEs.IDeviceManager = sender
            Return dm.AdminRightRequired
        End Function
        Public Overrides Sub FindSolution(sender As Object, e As EventArgs.NotifyFindSolutionEventArgs)
            'nothing to do
        End Sub
        Public Overrides ReadOnly Property Message As String
            Get
                Return _message
            End Get
        End Property
        Protected Overrides Sub OnLanguageChanged(e As EventArgs.LanguageChangedEventArgs)
            MyBase.OnLanguageChanged(e)
            _message = "Administrative rights required"
            ' The translation replaces the English default only when a Language is present.
            If Not Language Is Nothing Then _message = Language.Get(Enums.TranslateDeviceManager.notify_AdminRightsRequired, _message)
        End Sub
    End Class
End Module
#End Region
