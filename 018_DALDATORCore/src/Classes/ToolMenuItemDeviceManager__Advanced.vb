' Builds the Advanced submenu. It holds manager-wide commands grouped under three blue caption
' labels (installed packages, USB devices, clean-up), followed by auto-refresh and refresh, with
' separators between the blocks. Each child item is created with its icon cleared, so only the
' captions and this parent show images. OnLanguageChanged retitles this item and the three
' captions, which is why the captions are kept in fields. The item itself only opens the dropdown:
' FunctionMethod runs nothing and returns False, and the item is enabled whenever a device manager
' is present.
Imports DALDATOR.Core.Common.DeviceManager
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.Enums

Namespace Classes
Public Class ToolMenuItemDeviceManager__Advanced
    Inherits ToolMenuItemDeviceManagercore

    ''' <summary>
    ''' Caption labels are plain labels, not clickable commands, and are kept as fields so
    ''' OnLanguageChanged can change their text.
    ''' </summary>
    Private _sep__installedPackages As System.Windows.Forms.ToolStripLabel
    Private _sep__usbDevices As System.Windows.Forms.ToolStripLabel
    Private _sep__cleanUp As System.Windows.Forms.ToolStripLabel

    Sub New(deviceManager As INTERFACEs.IDeviceManager)
        MyBase.New(deviceManager)
        Image = Images.DeviceManger.Image_settings_16

        ' The caption for the first group has no text until OnLanguageChanged runs after the
        ' labels have been assigned.
        _sep__installedPackages = New System.Windows.Forms.ToolStripLabel With {
                                                                               .ForeColor = Color.Blue,
                                                                               .Image = Images.DeviceManger.Image_setup_16
                                                                                }
        DropDownItems.Add(_sep__installedPackages)
        ' The install-all, install-by-dialog and remove items all receive the whole device
        ' manager, not a single package.
        DropDownItems.Add(New ToolMenuItemDeviceManager__DriverPackages__setup__install(deviceManager) With {
                          .Image = Nothing
                          })
        DropDownItems.Add(New ToolMenuItemDeviceManager__DriverPackage__installByDialog(deviceManager) With {
                          .Image = Nothing
                          })
        DropDownItems.Add(New ToolMenuItemDeviceManager__DriverPackages__installed__Remove(deviceManager) With {
                          .Image = Nothing
                          })

        DropDownItems.Add(New System.Windows.Forms.ToolStripSeparator)


        _sep__usbDevices = New System.Windows.Forms.ToolStripLabel With {
                                                                               .ForeColor = Color.Blue,
                                                                               .Image = Images.DeviceManger.Image_USB_presented_16
                                                                                }

        DropDownItems.Add(_sep__usbDevices)
        ' The USB group is rescan, update by best driver package and remove, all bound to the same
        ' manager.
        DropDownItems.Add(New ToolMenuItemDeviceManager__Rescan(deviceManager) With {
                          .Image = Nothing
                          })
        DropDownItems.Add(New ToolMenuItemDeviceManager__USBs__UpdateByBestDriverPackage(deviceManager) With {
                          .Image = Nothing
                          })
        DropDownItems.Add(New ToolMenuItemDeviceManager__USBs__Remove(deviceManager) With {
                          .Image = Nothing
                          })

        DropDownItems.Add(New System.Windows.Forms.ToolStripSeparator)


        _sep__cleanUp = New System.Windows.Forms.ToolStripLabel With {
                                                                .ForeColor = Color.Blue,
                                                                .Image = Images.DeviceManger.Image_pc_16
                                                                }

        DropDownItems.Add(_sep__cleanUp)
        DropDownItems.Add(New ToolMenuItemDeviceManager__CleanUp(deviceManager) With {
                          .Image = Nothing
                          })
        DropDownItems.Add(New ToolMenuItemDeviceManager__ResetComDB(deviceManager) With {
                          .Image = Nothing
                          })

        DropDownItems.Add(New System.Windows.Forms.ToolStripSeparator)

        DropDownItems.Add(New ToolMenuItemDeviceManager__RefreshAuto(deviceManager) With {
                          .Image = Nothing
                          })

        DropDownItems.Add(New System.Windows.Forms.ToolStripSeparator)

        DropDownItems.Add(New ToolMenuItemDeviceManager__Refresh(deviceManager) With {
                          .Image = Nothing
                          })
    End Sub

    ''' <summary>
    ''' Each caption starts as an English literal. When a language is given, the literal is passed
    ''' to Language.Get with its key, and the resulting texts are then applied.
    ''' </summary>
    Protected Overrides Sub OnLanguageChanged(e As LanguageChangedEventArgs)
        MyBase.OnLanguageChanged(e)

        Dim defaultText As String = "Advanced"
        Dim defaultToolTipText As String = "Advanced settings for experienced"
        Dim defaultText__installedPackages As String = "Installed driver packages"
        Dim defaultText__usbDevices As String = "USB devices"
        Dim defaultText__cleanUp As String = "Clean up"

        If e.Language IsNot Nothing Then
            defaultText = e.Language.Get(TranslateDeviceManager.menu_Advanced, defaultText)
            defaultToolTipText = e.Language.Get(TranslateDeviceManager.menu_Advanced_ToolTipText, defaultToolTipText)

            defaultText__installedPackages = e.Language.Get(TranslateDeviceManager.InstalledPackages, defaultText__installedPackages)
            defaultText__usbDevices = e.Language.Get(TranslateDeviceManager.UsbDevices, defaultText__usbDevices)
            defaultText__cleanUp = e.Language.Get(TranslateDeviceManager.CleanUp, defaultText__cleanUp)
        End If

        Text = defaultText
        SetToolTipText(defaultToolTipText)

        ' The labels are assigned only after MyBase.New returns, so a language change raised
        ' before that finds them Nothing and this block skips them. All three are assigned
        ' together in the constructor.
        If _sep__usbDevices IsNot Nothing Then
            _sep__installedPackages.Text = defaultText__installedPackages
            _sep__usbDevices.Text = defaultText__usbDevices
            _sep__cleanUp.Text = defaultText__cleanUp
        End If
    End Sub

    ''' <summary>
    ''' The result depends only on a device manager being present and is True whenever one exists.
    ''' </summary>
    Public Overrides ReadOnly Property FunctionEnabled As Boolean
        Get
            If DeviceManager Is Nothing Then
                Return False
            End If
            If DeviceManager.IsBusy Then
            End If
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Runs nothing and returns False; the commands live in the dropdown items.
    ''' </summary>
    Public Overrides Function FunctionMethod() As Boolean
        Return False
    End Function
End Class
End Namespace
