' Defines three notifications about the device manager's state: a pending reboot, a busy Windows
' update installer and missing administrative rights. Each one derives from TNotifyData, and its
' NotifyEnabled reads one boolean flag from the sender, which it treats as an IDeviceManager. Only
' the reboot notification does anything in FindSolution. The other two leave their solution step
' empty. Each notification's text is rebuilt in OnLanguageChanged and cached in a private field
' that Message returns.
Option Explicit On
Option Strict Off

Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.ENUMs
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.Classes
Imports System.Threading

Namespace Common.DeviceManager.Notify.DeviceManager
    Public Module DeviceManager


#Region " Notifies "
        ''' <summary>
        ''' Only notification here whose FindSolution acts, asking the user and then rebooting.
        ''' </summary>
        Public Class RebootRequired : Inherits TNotifyData
            Public Sub New()
                MyBase.New(TNotifyType.Warning, TNotifyOwner.Fazit, TNotify.Fazit_RebootRequired, Nothing, True)
            End Sub
            ''' <summary>
            ''' Uses a direct CType with no type check, so a sender that is not an IDeviceManager
            ''' throws InvalidCastException here, unlike the TypeOf guard in FindSolution.
            ''' </summary>
            Public Overrides Function NotifyEnabled(ByVal sender As Object) As Boolean
                Dim Source As IDeviceManager = CType(sender, IDeviceManager)
                Return Source.RebootRequired
            End Function
            Public Overrides Sub FindSolution(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.NotifyFindSolutionEventArgs)
                If TypeOf sender Is IDeviceManager Then
                    Dim Source As IDeviceManager = CType(sender, IDeviceManager)
                    ' The delegate is built before the question is asked because it is only used
                    ' when Reboot must be marshalled to the control's thread.
                    Dim ts As New ThreadStart(AddressOf Source.Reboot)

                    If Source.ForceShowMessage(String.Format("PC must be rebooted.{0}{0}Reboot PC now?", vbCrLf), MsgBoxStyle.Question) = DialogResult.Yes Then
                        ' Control.Invoke runs Reboot synchronously on the thread that owns the
                        ' control; when no marshalling is needed, Reboot is called directly on the
                        ' current thread.
                        If CType(Source, IT).InvokableControl.InvokeRequired Then
                            CType(Source, IT).InvokableControl.Invoke(ts)
                        Else
                            Source.Reboot()
                        End If
                    End If
                    ' Set whatever the user answered, so declining also marks the message handled
                    ' and asks for no device manager refresh.
                    e.MessageHandled = True
                    e.RefreshDeviceManagerRequired = False
                End If
            End Sub
            'Translations
            Public Overrides ReadOnly Property Message() As String
                Get
                    Return _message
                End Get
            End Property
            ''' <summary>
            ''' Stays Nothing until OnLanguageChanged first runs, so Message returns Nothing before
            ''' any language change.
            ''' </summary>
            Private _message As String
            Protected Overrides Sub OnLanguageChanged(ByVal e As LanguageChangedEventArgs)
                MyBase.OnLanguageChanged(e)
                ' The English text is assigned first so it is shown when no Language is set, and
                ' it is passed to Language.Get as the fallback value.
                _message = "Reboot is required"
                If Me.Language IsNot Nothing Then
                    _message = Me.Language.Get([ENUMs].TranslateDeviceManager.notify_RebootRequired, _message)
                End If
            End Sub
        End Class
        Public Class WindowsupdateInstallerBusy : Inherits TNotifyData
            Public Sub New()
                MyBase.New(TNotifyType.Warning, TNotifyOwner.Fazit, TNotify.Fazit_WindowsupdateInstallerIsBusy, Nothing, False)
            End Sub
            Public Overrides Function NotifyEnabled(ByVal sender As Object) As Boolean
                Dim Source As IDeviceManager = CType(sender, IDeviceManager)
                Return Source.WindowsupdateInstallerBusy
            End Function
            ''' <summary>
            ''' Left empty, so no solution is offered and e is left unchanged.
            ''' </summary>
            Public Overrides Sub FindSolution(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.NotifyFindSolutionEventArgs)
            End Sub
            'Translations
            Public Overrides ReadOnly Property Message() As String
                Get
                    Return _message
                End Get
            End Property
            Private _message As String
            Protected Overrides Sub OnLanguageChanged(ByVal e As LanguageChangedEventArgs)
                MyBase.OnLanguageChanged(e)
                _message = "Windows update installer is busy"
                If Me.Language IsNot Nothing Then
                    _message = Me.Language.Get([ENUMs].TranslateDeviceManager.notify_WindowsupdateInstallerBusy, _message)
                End If
            End Sub
        End Class
        Public Class AdminRightsRequired : Inherits TNotifyData
            Public Sub New()
                MyBase.New(TNotifyType.Warning, TNotifyOwner.Fazit, TNotify.Fazit_AdminRightsRequired, Nothing, False)
            End Sub
            Public Overrides Function NotifyEnabled(ByVal sender As Object) As Boolean
                Dim Source As IDeviceManager = CType(sender, IDeviceManager)
                Return Source.AdminRightRequired
            End Function
            ''' <summary>
            ''' Left empty like the installer notification, so e keeps whatever values it arrived
            ''' with.
            ''' </summary>
            Public Overrides Sub FindSolution(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.NotifyFindSolutionEventArgs)
            End Sub
            'Translations
            Public Overrides ReadOnly Property Message() As String
                Get
                    Return _message
                End Get
            End Property
            Private _message As String
            Protected Overrides Sub OnLanguageChanged(ByVal e As LanguageChangedEventArgs)
                MyBase.OnLanguageChanged(e)
                _message = "Administrative rights required"
                If Me.Language IsNot Nothing Then
                    _message = Me.Language.Get([ENUMs].TranslateDeviceManager.notify_AdminRightsRequired, _message)
                End If
            End Sub
        End Class
#End Region

    End Module
End Namespace
