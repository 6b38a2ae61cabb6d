' Provides the menu item that resets the COM database through
' Common.DeviceManager.Functions.DeviceManger.ResetComDB. It is enabled only when the USB
' collection of the device manager exists and is empty. The reset runs only after the user answers
' Yes to a localized confirmation message.
Namespace Classes
Public Class ToolMenuItemDeviceManager__ResetComDB
    Inherits ToolMenuItemDeviceManagercore

    Sub New(ByVal deviceManager As INTERFACEs.IDeviceManager)
        MyBase.New(deviceManager)
        Me.Image = Nothing
    End Sub

#Region "ILanguageChanged"

    Protected Overrides Sub OnLanguageChanged(ByVal e As EventArgs.LanguageChangedEventArgs)

        Dim txt As String = "Reset COM Database"
        Dim toolTipText As String = "Use this option to reset the COM database in the registry to guarantee that COM ports get by next installation reasonable COM port numbers."

        If Not e.Language Is Nothing Then
            txt = e.Language.[Get](Enums.TranslateDeviceManager.menu_ResetComDB, txt)
            toolTipText = e.Language.[Get](Enums.TranslateDeviceManager.menu_ResetComDB_ToolTipText, toolTipText)

        End If

        ' Text
        Me.Text = txt

        ' Tooltip text
        SetToolTipText(toolTipText)

        ' Unlike the sibling items, the base handler is called last, so it runs only after this
        ' item's Text and tooltip are assigned.
        MyBase.OnLanguageChanged(e)
    End Sub

#End Region

    Public Overrides ReadOnly Property FunctionEnabled As Boolean
        Get
            If DeviceManager Is Nothing Then
                Return False
            End If

            If DeviceManager.USBs Is Nothing Then
                Return False
            End If

            ' A count of one or more disables the item. For example, with one device listed the
            ' reset is unavailable, and with zero it is offered.
            If DeviceManager.USBs.Count > 0 Then
                Return False
            End If

            Return True
        End Get
    End Property

    Public Overrides Function FunctionMethod() As Boolean
        ' --------------------------------------------------------------------------------
        ' Reset COM-DB
        ' COM database will be reset
        ' Continue
        ' --------------------------------------------------------------------------------
        Dim msg As String = "COM database will be reset"
        Dim msg_Continue As String = "Continue"

        If Not DeviceManager Is Nothing Then
            If Not DeviceManager.Language Is Nothing Then
                msg = DeviceManager.Language.[Get](Enums.TranslateDeviceManager.Msg_DatabaseReset, msg)
                msg_Continue = DeviceManager.Language.[Get](Enums.TranslateDeviceManager.Msg_Continue, msg_Continue)
            End If
        End If

        ' The message has no placeholder. With the defaults the dialog reads "COM database will be
        ' reset", a blank line, then "Continue?".
        msg_Continue = String.Format("{0}?", msg_Continue)

        If DeviceManager.ShowMessage( _
        String.Format("{0}{1}{1}{2}", msg, vbNewLine, msg_Continue), MsgBoxStyle.Question) _
        <> DialogResult.Yes Then Return False

        ' Call function
        Common.DeviceManager.Functions.DeviceManger.ResetComDB()

        ' False is returned both when the user declines and after the reset.
        Return False
    End Function

End Class
End Namespace
