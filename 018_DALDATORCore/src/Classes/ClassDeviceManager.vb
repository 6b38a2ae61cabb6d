' Builds the right-click menu for a single USB device in a device manager view, along with the
' items it contains. Each item reports FunctionEnabled from the device's state (installed,
' presented, activated) and from whether the Devcon or DPInst wrapper supports the needed command.
' Its FunctionMethod usually asks for confirmation through DeviceManager.ShowMessage, runs one of
' the USB's Devcon operations, and passes the returned response to TryShowMessage. Menu text and
' tooltips are set in OnLanguageChanged from English defaults, which are replaced by translations
' when a language is supplied. The update-driver item fills a submenu from the device's supported
' driver packages and rebuilds it when the package count or the monitored content changes.
Imports System.IO
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.Common
Imports DALDATOR.Core.Interop.Windows
Imports DALDATOR.Core.Interop.Devcon
Imports DALDATOR.Core.Interop.DPInst
Imports DALDATOR.Core.Interop.DPInst.xml

Namespace Classes

  ''' <summary>
  ''' Defines the menu to remove a USB device together with its installed driver package
  ''' </summary> 
  Public Class ToolMenuItemDeviceManager__USB__RemoveWithDriverPackage
    Inherits ToolMenuItemDeviceManager__USB__core
#Region "Constructor"
    ''' <summary>
    ''' Creates the item for one USB device; the base class keeps the device and exposes it as USB
    ''' and DeviceManager.
    ''' </summary>
    Public Sub New(ByVal usb As INTERFACEs.IUSB)
      MyBase.New(usb)
      Image = Common.DeviceManager.Images.DeviceManger.Image_remove_16
    End Sub
#End Region 'Constructor

#Region "Language"
    ''' <summary>
    ''' The base handler runs first here, then Text and the tooltip are overwritten; the English
    ''' strings are passed to Language.Get as the fallback and stay as they are when e.Language is
    ''' Nothing.
    ''' </summary>
    Protected Overrides Sub OnLanguageChanged(ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs)
      MyBase.OnLanguageChanged(e)
      Dim text, toolTipText As String
      text = "Uninstall this USB device and used driver Package"
      toolTipText = "Uninstalls this USB device and used driver package"

      If e.Language IsNot Nothing Then
        text = e.Language.Get(Enums.TranslateDeviceManager.menu_USB_RemoveWithDriverPackage, text)
        toolTipText = e.Language.Get(Enums.TranslateDeviceManager.menu_USB_RemoveWithDriverPackage_ToolTipText, toolTipText)
      End If

      Me.Text = text
      SetToolTipText(toolTipText)
    End Sub
#End Region 'Language

    ''' <summary>
    ''' Offered only when Devcon can remove devices, DPInst supports Select, the device is installed
    ''' and a driver package is recorded as installed. FunctionMethod puts InstalledDriverPackage
    ''' into its prompt, so the last check keeps that value non-null.
    ''' </summary>
    Public Overrides ReadOnly Property FunctionEnabled As Boolean
      Get
        If USB Is Nothing Then Return False
        If USB.DeviceManager Is Nothing Then Return False
        If Not USB.DeviceManager.Devcon.IsSupported(Devcon.ExeCommandType.Remove) Then Return False
        If Not USB.DeviceManager.DPInst.IsSupported(DPInst.ExeCommandType.Select) Then Return False

        If Not USB.Installed Then Return False
        If USB.InstalledDriverPackage Is Nothing Then Return False

        Return True
      End Get
    End Property

    Public Overrides Function FunctionMethod() As Boolean
      'Mach eine Sicherheitsabfrage 

      Dim msg As String
      Dim _Continue As String
      ' Default prompt template; {0} receives the device and {1} the driver package, each quoted
      ' and surrounded by blank lines.
      msg = "{0} and the driver package {1} will be removed from System"
      _Continue = "Continue"

      If DeviceManager IsNot Nothing AndAlso DeviceManager.Language IsNot Nothing Then
        msg = DeviceManager.Language.Get(Enums.TranslateDeviceManager.Msg_RemoveWithDRV, msg)
        _Continue = DeviceManager.Language.Get(Enums.TranslateDeviceManager.Msg_Continue, _Continue)
      End If

      ' The space after each placeholder is removed because the inserted values bring their own
      ' line breaks. For device X and package P the result reads "X", a blank line, "and the
      ' driver package ", a blank line, "P", a blank line, then "will be removed from System".
      msg = msg.Replace("{0} ", "{0}").Replace("{1} ", "{1}")
      msg = String.Format(msg, """" & USB.ToString & """" & vbNewLine & vbNewLine, vbNewLine & vbNewLine & """" & USB.InstalledDriverPackage.ToString & """" & vbNewLine & vbNewLine)
      _Continue &= "?"

      ' The final prompt is the message, one blank line and "Continue?". Any answer other than Yes
      ' returns False without removing anything.
      If DeviceManager.ShowMessage(String.Format("{0}{1}{1}{2}", msg, vbNewLine, _Continue), vbQuestion) <> Windows.Forms.DialogResult.Yes Then Return False

      ' The response records which external tool produced it, and only that wrapper reports the
      ' outcome. A wrapper type matching neither case shows no message.
      Dim result As DALDATOR.Core.Structures.ExeResponse = USB.DevconRemoveWithDriverPackage
      Select Case result.WrapperType
        Case Enums.ExeWrapperType.Devcon
          USB.DeviceManager.Devcon.TryShowMessage(USB, result)
        Case Enums.ExeWrapperType.DPInst
          USB.DeviceManager.DPInst.TryShowMessage(USB, result)
      End Select

      Return True
    End Function

  End Class

  ''' <summary>
  ''' Defines the the menu to execute a rescan
  ''' </summary> 
  Public Class ToolMenuItemDeviceManager__Rescan
    Inherits ToolMenuItemDeviceManagercore
#Region "Constructor"
    ''' <summary>
    ''' Rescan works on the whole device manager, so this item receives the manager rather than a
    ''' USB device.
    ''' </summary>
    Public Sub New(ByVal deviceManager As INTERFACEs.IDeviceManager)
      MyBase.New(deviceManager)
      Image = Common.DeviceManager.Images.DeviceManger.Image_search_16
    End Sub
#End Region 'Constructor

#Region "Language"
    ''' <summary>
    ''' Unlike the USB items that call the base first, this handler sets its own text and tooltip
    ''' before calling the base handler.
    ''' </summary>
    Protected Overrides Sub OnLanguageChanged(ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs)
      Dim text, toolTipText As String
      text = "Scan for hardware changes"
      toolTipText = "Searchs for newly connected USB devices"
      If e.Language IsNot Nothing Then
        text = e.Language.Get(Enums.TranslateDeviceManager.menu_Rescan, text)
        toolTipText = e.Language.Get(Enums.TranslateDeviceManager.menu_Rescan_ToolTipText, toolTipText)
      End If

      Me.Text = text
      SetToolTipText(toolTipText)
      MyBase.OnLanguageChanged(e)
    End Sub
#End Region 'Language

    ''' <summary>
    ''' Represents the current state of this menu item
    ''' </summary>
    Public Overrides ReadOnly Property FunctionEnabled As Boolean
      Get
        ' Needs only a Devcon instance that supports Rescan; no device state is involved.
        If DeviceManager Is Nothing Then Return False
        If DeviceManager.Devcon Is Nothing Then Return False
        Return DeviceManager.Devcon.IsSupported(Devcon.ExeCommandType.Rescan)
      End Get
    End Property

    Public Overrides Function FunctionMethod() As Boolean
      ' Runs the rescan and hands its response straight to TryShowMessage. This item returns False
      ' even when the rescan has run.
      DeviceManager.Devcon.TryShowMessage(DeviceManager.Devcon.Rescan, True)
      Return False
    End Function

  End Class

  ''' <summary>
  ''' Groups the single-device actions (find solution, rescan, test, enable/disable/restart, the
  ''' three removals, the two update ways) and then actions for all USB devices. Separators divide
  ''' the groups, and Refresh comes last. Device-wide items receive usb.DeviceManager instead of the
  ''' device.
  ''' </summary>
  Friend Class ToolContextMenuDeviceManager__USB
    Inherits ToolContextDeviceManager__core

    Public Sub New(ByVal usb As INTERFACEs.IUSB)
      ' The menu is bound to the device's manager, so usb must be non-null with a DeviceManager
      ' when the menu is built.
      MyBase.New(usb.DeviceManager)

      'First the item to find a solution
      Me.Items.Add(New ToolMenuItemDeviceManager__FindSolution__T(usb))
      Me.Items.Add(New ToolStripSeparator)

      Me.Items.Add(New ToolMenuItemDeviceManager__Rescan(usb.DeviceManager))
      Me.Items.Add(New ToolStripSeparator)

      Me.Items.Add(New ToolMenuItemDeviceManager__USB__Test(usb))
      Me.Items.Add(New ToolStripSeparator)

      Me.Items.Add(New ToolMenuItemDeviceManager__USB__Enable(usb))
      Me.Items.Add(New ToolMenuItemDeviceManager__USB__Disable(usb))
      Me.Items.Add(New ToolMenuItemDeviceManager__USB__Restart(usb))
      Me.Items.Add(New ToolStripSeparator)

      Me.Items.Add(New ToolMenuItemDeviceManager__USB__Remove(usb))
      Me.Items.Add(New ToolMenuItemDeviceManager__USB__RemoveDriverPackage(usb))
      Me.Items.Add(New ToolMenuItemDeviceManager__USB__RemoveWithDriverPackage(usb))
      Me.Items.Add(New ToolStripSeparator)

      Me.Items.Add(New ToolMenuItemDeviceManager__USB__UpdateByFolderBrowserDialog(usb))
      Me.Items.Add(New ToolMenuItemDeviceManager__USB__UpdateBySupportedDrivers(usb))
      Me.Items.Add(New ToolStripSeparator)

      'branch Apply to all USB Devices
      Me.Items.Add(New ToolMenuItemDeviceManager__USBs__Remove(usb.DeviceManager))
      Me.Items.Add(New ToolMenuItemDeviceManager__USBs__UpdateByBestDriverPackage(usb.DeviceManager))
      Me.Items.Add(New ToolStripSeparator)

      Me.Items.Add(New ToolMenuItemDeviceManager__Refresh(usb.DeviceManager))

    End Sub

  End Class

  ''' <summary>
  ''' Defines the uninstaller tool menu Disable
  ''' </summary>
  Public Class ToolMenuItemDeviceManager__USB__Disable
    Inherits ToolMenuItemDeviceManager__USB__core
#Region "Constructor"
    Public Sub New(ByVal usb As INTERFACEs.IUSB)
      MyBase.New(usb)
      Image = Common.DeviceManager.Images.DeviceManger.Image_off_16
    End Sub
#End Region 'Constructor

#Region "Language"
    Protected Overrides Sub OnLanguageChanged(ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs)
      Dim text, toolTipText As String
      text = "Deactivate this USB device"
      toolTipText = "Deactivates this USB device"

      If e.Language IsNot Nothing Then
        text = e.Language.Get(Enums.TranslateDeviceManager.menu_USB_Disable, text)
        toolTipText = e.Language.Get(Enums.TranslateDeviceManager.menu_USB_Disable_ToolTipText, toolTipText)
      End If

      Me.Text = text
      SetToolTipText(toolTipText)
      MyBase.OnLanguageChanged(e)
    End Sub
#End Region 'Language

    ''' <summary>
    ''' Disabling is offered only for a device that is installed, currently present and activated,
    ''' and only when Devcon supports Disable.
    ''' </summary>
    Public Overrides ReadOnly Property FunctionEnabled As Boolean
      Get
        If USB Is Nothing Then Return False

        If Not USB.Installed Then Return False
        If Not USB.Presented Then Return False
        If Not USB.Activated Then Return False

        If USB.DeviceManager Is Nothing Then Return False
        If USB.DeviceManager.Devcon Is Nothing Then Return False
        Return USB.DeviceManager.Devcon.IsSupported(Devcon.ExeCommandType.Disable)
      End Get
    End Property

    Public Overrides Function FunctionMethod() As Boolean
      Dim msg As String
      Dim _Continue As String
      msg = "{0} will be disabled"
      _Continue = "Continue"

      If DeviceManager IsNot Nothing AndAlso DeviceManager.Language IsNot Nothing Then
        msg = DeviceManager.Language.Get(Enums.TranslateDeviceManager.Msg_Disable, msg)
        _Continue = DeviceManager.Language.Get(Enums.TranslateDeviceManager.Msg_Continue, _Continue)
      End If

      ' Same placeholder trimming as in the other prompts, so the quoted device name stands on its
      ' own between blank lines.
      msg = msg.Replace("{0} ", "{0}")

      msg = String.Format(msg, """" & USB.ToString & """" & vbNewLine & vbNewLine)
      _Continue &= "?"

      ' Disabling needs a Yes answer; otherwise the method returns False.
      If DeviceManager.ShowMessage(String.Format("{0}{1}{1}{2}", msg, vbNewLine, _Continue), vbQuestion) <> Windows.Forms.DialogResult.Yes Then Return False

      ' DevconDisable runs first, and its response is then passed to Devcon for reporting.
      DeviceManager.Devcon.TryShowMessage(USB, USB.DevconDisable)
      Return True
    End Function
  End Class

  ''' <summary>
  ''' Defines the uninstaller tool menu Enable
  ''' </summary>
  Public Class ToolMenuItemDeviceManager__USB__Enable
    Inherits ToolMenuItemDeviceManager__USB__core
#Region "Constructor"
    Public Sub New(ByVal usb As INTERFACEs.IUSB)
      MyBase.New(usb)
      Image = Common.DeviceManager.Images.DeviceManger.Image_USB_presented_16
    End Sub
#End Region 'Constructor

#Region "Language"
    Protected Overrides Sub OnLanguageChanged(ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs)
      MyBase.OnLanguageChanged(e)
      Dim text, toolTipText As String
      text = "Activate this USB device"
      toolTipText = "Activates this USB device"

      If e.Language IsNot Nothing Then
        text = e.Language.Get(Enums.TranslateDeviceManager.menu_USB_Enable, text)
        toolTipText = e.Language.Get(Enums.TranslateDeviceManager.menu_USB_Enable_ToolTipText, toolTipText)
      End If

      Me.Text = text
      SetToolTipText(toolTipText)
    End Sub
#End Region

    ''' <summary>
    ''' Mirrors the Disable item: Disable requires Activated and this item requires it to be false,
    ''' so for one device at most one of the two is enabled.
    ''' </summary>
    Public Overrides ReadOnly Property FunctionEnabled As Boolean
      Get
        If USB Is Nothing Then Return False

        If Not USB.Installed Then Return False
        If Not USB.Presented Then Return False

        If USB.Activated Then Return False

        If USB.DeviceManager Is Nothing Then Return False
        If USB.DeviceManager.Devcon Is Nothing Then Return False
        Return USB.DeviceManager.Devcon.IsSupported(Devcon.ExeCommandType.Enable)
      End Get
    End Property

    ''' <summary>
    ''' Enabling runs at once, without a confirmation prompt.
    ''' </summary>
    Public Overrides Function FunctionMethod() As Boolean
      DeviceManager.Devcon.TryShowMessage(USB, USB.DevconEnable)
      Return True
    End Function
  End Class

  ''' <summary>
  ''' Defines the uninstaller tool menu restart
  ''' </summary>
  Public Class ToolMenuItemDeviceManager__USB__Restart
    Inherits ToolMenuItemDeviceManager__USB__core

#Region "Constructor"
    Public Sub New(ByVal usb As INTERFACEs.IUSB)
      MyBase.New(usb)
      Image = Common.DeviceManager.Images.DeviceManger.Image_restart_16
    End Sub
#End Region 'Constructor

#Region "Language"
    Protected Overrides Sub OnLanguageChanged(ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs)
      MyBase.OnLanguageChanged(e)
      Dim text, toolTipText As String
      text = "Restart this USB device"
      toolTipText = "Restarts this USB device"

      If e.Language IsNot Nothing Then
        text = e.Language.Get(Enums.TranslateDeviceManager.menu_USB_Restart, text)
        toolTipText = e.Language.Get(Enums.TranslateDeviceManager.menu_USB_Restart_ToolTipText, toolTipText)
      End If

      Me.Text = text
      SetToolTipText(toolTipText)
    End Sub
#End Region

    ''' <summary>
    ''' Needs only a present device and Devcon support for Restart. The installed and activated
    ''' states are not checked.
    ''' </summary>
    Public Overrides ReadOnly Property FunctionEnabled As Boolean
      Get
        If USB Is Nothing Then Return False
        If Not USB.Presented Then Return False
        If USB.DeviceManager Is Nothing Then Return False
        If USB.DeviceManager.Devcon Is Nothing Then Return False
        If Not USB.DeviceManager.Devcon.IsSupported(Devcon.ExeCommandType.Restart) Then Return False
        Return USB.Presented
      End Get
    End Property

    ''' <summary>
    ''' Restarts without asking first and reports the response through Devcon.
    ''' </summary>
    Public Overrides Function FunctionMethod() As Boolean
      DeviceManager.Devcon.TryShowMessage(USB, USB.DevconRestart)
      Return True
    End Function
  End Class

  ''' <summary>
  ''' Defines the common menu to update a USB device using the best driver package
  ''' </summary> 
  Public Class ToolMenuItemDeviceManager__USB__UpdateByBestDriverPackage
    Inherits ToolMenuItemDeviceManager__USB__core

#Region "Constructor"
    ''' <summary>
    ''' No image is set here; this item appears as the blue heading inside the update-driver
    ''' submenu.
    ''' </summary>
    Public Sub New(ByVal usb As INTERFACEs.IUSB)
      MyBase.New(usb)
    End Sub
#End Region 'Constructor

#Region "Language"
    Protected Overrides Sub OnLanguageChanged(ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs)
      MyBase.OnLanguageChanged(e)

      Dim text, toolTipText As String
      text = "Best driver package"
      toolTipText = "Updates this USB device using the best driver package from the setup or INF folder"

      If e.Language IsNot Nothing Then
        text = e.Language.Get(Enums.TranslateDeviceManager.menu_USB_UpdateByBestDriverPackage, text)
        toolTipText = e.Language.Get(Enums.TranslateDeviceManager.menu_USB_UpdateByBestDriverPackage_ToolTipText, toolTipText)
      End If

      Me.Text = text
      SetToolTipText(toolTipText)
    End Sub
#End Region 'Language

    ''' <summary>
    ''' Requires a present device and a best supported package, since the prompt formats
    ''' BestSupportedDriverPackage.
    ''' </summary>
    Public Overrides ReadOnly Property FunctionEnabled As Boolean
      Get
        If USB Is Nothing Then Return False
        If Not USB.Presented Then Return False
        If USB.BestSupportedDriverPackage Is Nothing Then Return False
        If USB.DeviceManager Is Nothing Then Return False
        If Not USB.DeviceManager.Devcon.IsSupported(Devcon.ExeCommandType.UpdateDrv) Then Return False

        Return True
      End Get
    End Property

    Public Overrides Function FunctionMethod() As Boolean
      Dim msg As String
      Dim _Continue As String
      msg = "{0} will be updated using {1}"
      _Continue = "Continue"

      If DeviceManager IsNot Nothing AndAlso DeviceManager.Language IsNot Nothing Then
        msg = DeviceManager.Language.Get(Enums.TranslateDeviceManager.Msg_UpdateUsing, msg)
        _Continue = DeviceManager.Language.Get(Enums.TranslateDeviceManager.Msg_Continue, _Continue)
      End If

      ' After trimming, {0} gets the quoted device followed by a blank line and {1} gets a blank
      ' line followed by the quoted package, with no trailing break because the template ends
      ' there.
      msg = msg.Replace("{0} ", "{0}").Replace("{1} ", "{1}")
      msg = String.Format(msg, """" & USB.ToString & """" & vbNewLine & vbNewLine, vbNewLine & vbNewLine & """" & USB.BestSupportedDriverPackage.ToString & """")
      _Continue &= "?"


      ' Confirmation is asked only when a driver is already installed. A device without an
      ' installed driver is updated straight away.
      If USB.Installed Then
        If DeviceManager.ShowMessage(String.Format("{0}{1}{1}{2}", msg, vbNewLine, _Continue), vbQuestion) <> Windows.Forms.DialogResult.Yes Then Return False
      End If

      DeviceManager.Devcon.TryShowMessage(USB, USB.DevconUpdateByBestDriverPackage())
      Return True
    End Function
  End Class

  ''' <summary>
  ''' Defines the common menu to update a USB device by one of its supported driver packages
  ''' </summary> 
  Public Class ToolMenuItemDeviceManager__USB__UpdateBySupportedDrivers
    Inherits ToolMenuItemDeviceManager__USB__core

#Region "Constructor"
    Public Sub New(ByVal usb As INTERFACEs.IUSB)
      MyBase.New(usb)
      Image = Common.DeviceManager.Images.DeviceManger.Image_setup_16
    End Sub
#End Region 'Constructor

#Region "Language"
    Protected Overrides Sub OnLanguageChanged(ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs)
      Dim text, toolTipText As String
      text = "Update driver"
      toolTipText = "List of driver packages from setup and INF folder that could be used to update this USB device"
      If e.Language IsNot Nothing Then
        text = e.Language.Get(Enums.TranslateDeviceManager.menu_USB_UpdateBySupportedDrivers, text)
        toolTipText = e.Language.Get(Enums.TranslateDeviceManager.menu_USB_UpdateBySupportedDrivers_ToolTipText, toolTipText)
      End If

      Me.Text = text
      SetToolTipText(toolTipText)
      MyBase.OnLanguageChanged(e)
    End Sub
#End Region 'Language

    ''' <summary>
    ''' Enabled exactly when SetState has put at least one entry into the submenu. With no supported
    ''' packages the item stays disabled.
    ''' </summary>
    Public Overrides ReadOnly Property FunctionEnabled As Boolean
      Get
        Return DropDownItems.Count > 0
      End Get
    End Property

    ''' <summary>
    ''' Returns False and does nothing itself; the updates run from the submenu entries.
    ''' </summary>
    Public Overrides Function FunctionMethod() As Boolean
      Return False
    End Function

    ''' <summary>
    ''' Set when the manager's monitored content changes, so the next SetState rebuilds the submenu
    ''' even if the package count is unchanged.
    ''' </summary>
    Private _fourceSetState As Boolean
    Protected Overrides Sub OnDeviceManager__MonitoredContentChanged(ByVal sender As Object, ByVal e As System.EventArgs)
      MyBase.OnDeviceManager__MonitoredContentChanged(sender, e)
      Me._fourceSetState = True
    End Sub

    ''' <summary>
    ''' Package count used for the last rebuild. It starts at 0, so a first SetState with zero
    ''' packages and no forced flag returns early and leaves the submenu empty.
    ''' </summary>
    Private _listCount As Integer
    Protected Overrides Sub SetState()
      MyBase.SetState()

      If USB Is Nothing Then Return
      If USB.SupportedDriverPackages Is Nothing Then Return
      ' A forced rebuild clears the flag. Otherwise the method returns unless the count differs
      ' from the last rebuild; for example, a count of 3 against _listCount 2 rebuilds.
      If _fourceSetState = True Then
        _fourceSetState = False
      Else
        If USB.SupportedDriverPackages Is Nothing OrElse _listCount = USB.SupportedDriverPackages.Count Then
          Return
        End If
      End If

      _listCount = USB.SupportedDriverPackages.Count

' Each pass disposes and removes the first entry, then jumps back to restart the enumeration,
' because the collection is being changed while it is enumerated. The loop ends when no entries
' are left.
RemoveDropDownItems:
      For Each subMenuItem As IDisposable In Me.DropDownItems()
        subMenuItem.Dispose()
        Me.DropDownItems.Remove(CType(subMenuItem, ToolStripItem))
        GoTo RemoveDropDownItems
      Next
      ' With more than one package, the best one is shown first in blue, with a colon added to the
      ' heading item's text, a label naming the package and a separator.
      If USB.SupportedDriverPackages.Count > 1 Then
        Me.DropDownItems.Add(New ToolMenuItemDeviceManager__USB__UpdateByBestDriverPackage(USB) With {.Text = String.Concat(.Text, ":"), .ForeColor = Color.Blue})
        Me.DropDownItems.Add(New ToolStripLabel With {.Text = USB.BestSupportedDriverPackage.ToString, .ForeColor = Color.Blue})
        Me.DropDownItems.Add(New ToolStripSeparator)
      End If
      Dim supportedDriverPackage As INTERFACEs.IDriverPackage, installedDriverPackage As INTERFACEs.IDriverPackage
      supportedDriverPackage = USB.BestSupportedDriverPackage
      installedDriverPackage = USB.InstalledDriverPackage
      ' The loop runs over a copy of the package list rather than over USB.SupportedDriverPackages
      ' itself.
      Dim _tmpSupportedDriverPackages As New List(Of INTERFACEs.IDriverPackage)
      _tmpSupportedDriverPackages.AddRange(USB.SupportedDriverPackages)
      For Each driverPack As INTERFACEs.IDriverPackage In _tmpSupportedDriverPackages
        ' Matches by reference. The installed package is checked, the best one is shown in blue,
        ' and a package that is both is only checked because the installed test comes first.
        If driverPack Is installedDriverPackage Then
          Me.DropDownItems.Add(New ToolMenuItemDeviceManager__USB__UpdateByDriverPackage(USB, driverPack) With {.Checked = True})
        ElseIf driverPack Is supportedDriverPackage Then
          Me.DropDownItems.Add(New ToolMenuItemDeviceManager__USB__UpdateByDriverPackage(USB, driverPack) With {.ForeColor = Color.Blue})
        Else
          Me.DropDownItems.Add(New ToolMenuItemDeviceManager__USB__UpdateByDriverPackage(USB, driverPack))
        End If
      Next

      ' The base SetState runs a second time so that it acts on the rebuilt drop-down items.
      MyBase.SetState()
    End Sub

  End Class

  ''' <summary>
  ''' Defines the common menu to update a USB device from a driver package folder
  ''' </summary> 
  Public Class ToolMenuItemDeviceManager__USB__UpdateByFolderBrowserDialog
    Inherits ToolMenuItemDeviceManager__USB__core
#Region "Constructor"
    Public Sub New(ByVal usb As INTERFACEs.IUSB)
      MyBase.New(usb)
      Image = Common.DeviceManager.Images.DeviceManger.Image_setup_16
    End Sub
#End Region 'Constructor
#Region "Language"
    Protected Overrides Sub OnLanguageChanged(ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs)
      MyBase.OnLanguageChanged(e)
      Dim text, toolTipText As String
      text = "Update driver from folder"
      toolTipText = "Updates this USB device from known driver package path"
      If e.Language IsNot Nothing Then
        text = e.Language.Get(Enums.TranslateDeviceManager.menu_USB_UpdateByFolderBrowserDialog, text)
        toolTipText = e.Language.Get(Enums.TranslateDeviceManager.menu_USB_UpdateByFolderBrowserDialog_ToolTipText, toolTipText)
      End If

      Me.Text = text
      SetToolTipText(toolTipText)
    End Sub
#End Region
    ''' <summary>
    ''' Needs only Devcon support for UpdateDrv and a present device; whether a driver is installed
    ''' is not checked.
    ''' </summary>
    Public Overrides ReadOnly Property FunctionEnabled As Boolean
      Get
        If USB Is Nothing Then Return False
        If USB.DeviceManager Is Nothing Then Return False
        If Not USB.DeviceManager.Devcon.IsSupported(Devcon.ExeCommandType.UpdateDrv) Then Return False

        Return USB.Presented
      End Get
    End Property

    ''' <summary>
    ''' DevconUpdateByFolderBrowserDialog runs first and its response is then reported through
    ''' Devcon. No separate confirmation is asked here.
    ''' </summary>
    Public Overrides Function FunctionMethod() As Boolean
      DeviceManager.Devcon.TryShowMessage(USB, USB.DevconUpdateByFolderBrowserDialog)
      Return True
    End Function
  End Class

  ''' <summary>
  ''' Defines the uninstaller tool menu Uninstall
  ''' </summary> 
  Public Class ToolMenuItemDeviceManager__USB__Remove
    Inherits ToolMenuItemDeviceManager__USB__core

#Region "Constructor"
    Public Sub New(ByVal usb As INTERFACEs.IUSB)
      MyBase.New(usb)
      Image = Common.DeviceManager.Images.DeviceManger.Image_remove_16
    End Sub
#End Region 'Constructor

#Region "Language"
    Protected Overrides Sub OnLanguageChanged(ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs)
      MyBase.OnLanguageChanged(e)
      Dim text, toolTipText As String
      text = "Uninstall this USB device"
      toolTipText = "Uninstalls this USB device"

      If e.Language IsNot Nothing Then
        text = e.Language.Get(Enums.TranslateDeviceManager.menu_USB_Remove, text)
        toolTipText = e.Language.Get(Enums.TranslateDeviceManager.menu_USB_Remove_ToolTipText, toolTipText)
      End If

      Me.Text = text
      SetToolTipText(toolTipText)
    End Sub
#End Region

    ''' <summary>
    ''' Unlike the other device items, this one checks no device state; any device qualifies once
    ''' Devcon supports Remove.
    ''' </summary>
    Public Overrides ReadOnly Property FunctionEnabled As Boolean
      Get
        If USB Is Nothing Then Return False
        If USB.DeviceManager Is Nothing Then Return False
        Return USB.DeviceManager.Devcon.IsSupported(Devcon.ExeCommandType.Remove)
      End Get
    End Property

    Public Overrides Function FunctionMethod() As Boolean
      Dim msg As String
      Dim _Continue As String
      msg = "{0} will be removed from System"
      _Continue = "Continue"

      If DeviceManager IsNot Nothing AndAlso DeviceManager.Language IsNot Nothing Then
        msg = DeviceManager.Language.Get(Enums.TranslateDeviceManager.Msg_RemoveFromSystem, msg)
        _Continue = DeviceManager.Language.Get(Enums.TranslateDeviceManager.Msg_Continue, _Continue)
      End If

      ' Trims the space after the placeholder so the quoted device name stands alone, followed by
      ' a blank line and the rest of the sentence.
      msg = msg.Replace("{0} ", "{0}")

      msg = String.Format(msg, """" & USB.ToString & """" & vbNewLine & vbNewLine)
      _Continue &= "?"

      ' Removal needs a Yes answer; otherwise False is returned and the device is left as it is.
      If DeviceManager.ShowMessage(String.Format("{0}{1}{1}{2}", msg, vbNewLine, _Continue), vbQuestion) <> Windows.Forms.DialogResult.Yes Then Return False

      DeviceManager.Devcon.TryShowMessage(USB, USB.DevconRemove)
      Return True
    End Function
  End Class

End Namespace
