' Provides a troubleshooting menu item for a whole group rather than a single object. Instead of
' holding a notifications object, it keeps only a TNotifyOwner value. It looks up the matching
' collection on the device manager each time T is read, so T reflects whichever collection the
' device manager holds at that moment. Disposing resets the stored value, after which T yields
' Nothing.
Option Strict On

Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums

Namespace Classes
Public Class ToolMenuItemDeviceManager__FindSolution__TCollection__lateBinding
        Inherits ToolMenuItemDeviceManager__FindSolution__T
        ''' <summary>
        ''' notifier owner e.g (inf file / driver package / collection of driver packages)
        ''' </summary>
        ''' <remarks></remarks>
        Private _owner As TNotifyOwner

    ''' <summary>
    ''' owner is only stored here; nothing is resolved until T is read.
    ''' </summary>
    Sub New(ByVal deviceManager As IDeviceManager, ByVal owner As TNotifyOwner)
        MyBase.New(deviceManager)
        _owner = owner
    End Sub

    ''' <summary>
    ''' Releases the unmanaged resources used by the System.ComponentModel.Component 
    ''' and optionally releases the managed resources.
    ''' </summary>
    ''' <param name="disposing">true to release both managed and unmanaged resources; 
    ''' false to release only unmanaged resources.</param>
    ''' <remarks></remarks>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
        ' The owner is reset after the base dispose. Fazit matches no case in T, so any later read
        ' of T returns Nothing.
        _owner = TNotifyOwner.Fazit
    End Sub

#Region "ILanguageChanged"

    Protected Overrides Sub OnLanguageChanged(ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs)
        MyBase.OnLanguageChanged(e)

        ' Default values
        Dim txt As String = "Troubleshoot this group"
        Dim toolTipText As String = "Troubleshoots this group"

        If Not e.Language Is Nothing Then
            txt = e.Language.[Get](TranslateDeviceManager.menu_Tcollection, txt)
            toolTipText = e.Language.[Get](TranslateDeviceManager.menu_Tcollection_ToolTipText, toolTipText)
        End If

        ' Text
        Me.Text = txt

        ' Tooltip text
        SetToolTipText(toolTipText)
    End Sub

#End Region

    Public Overrides ReadOnly Property T As IT
        Get
            If DeviceManager Is Nothing Then
                Return Nothing
            End If

            ' Installed packages, setup packages and USB devices each supply their own
            ' NotificationsObject. A missing collection gives Nothing instead of throwing.
            Select Case _owner
                Case TNotifyOwner.DRVs__inst
                    If DeviceManager.DriverPackages__installed Is Nothing Then
                        Return Nothing
                    Else
                        Return DeviceManager.DriverPackages__installed.NotificationsObject
                    End If

                Case TNotifyOwner.DRVs__setup
                    If DeviceManager.DriverPackages__setup Is Nothing Then
                        Return Nothing
                    Else
                        Return DeviceManager.DriverPackages__setup.NotificationsObject
                    End If

                Case TNotifyOwner.USBs
                    If DeviceManager.USBs Is Nothing Then
                        Return Nothing
                    Else
                        Return DeviceManager.USBs.NotificationsObject
                    End If

            End Select

            ' This is reached for any other owner value, including Fazit after Dispose.
            Return Nothing
        End Get
    End Property
End Class
End Namespace
