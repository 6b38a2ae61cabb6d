' Hosts a tab control with four pages (summary, installed driver packages, driver packages to set
' up, USB devices) bound to one DeviceManager that the constructor creates. The constructor loads
' the tab icons, wires the lists and notify windows to that manager, sets the tab headers and then
' shows every page. Refresh and language events from the manager rerun the header update,
' marshalled onto the UI thread. Setting ShownWindows rebuilds the visible page set and keeps or
' restores the selected tab, and a one-shot _userWantedWindow can choose that tab.
Imports System.Threading

Namespace Classes

''' <summary>
''' The debugger shows this control by its ToString result instead of its field list.
''' </summary>
<System.Diagnostics.DebuggerDisplay("{ToString}")> _
Public Class DeviceManagerTabControl

    Inherits UserControl

#Region "Control & Components"



#End Region '"Control & Components"

    ''' <summary>
    ''' Each page has its own bit, so values can be combined and tested with And; None is 0 and All
    ''' is 30 (2+4+8+16).
    ''' </summary>
    <System.Flags()> _
    Public Enum Window
        None = 0
        Fazit = 2
        DRVs_setup = 4
        DRVs_installed = 8
        USBs = 16
        All = Fazit Or DRVs_setup Or DRVs_installed Or USBs
    End Enum

    Private _image16_Fazit As Bitmap
    Private _image16_USBs As Bitmap
    Private _image16_DRVs__installed As Bitmap
    Private _image16_DRVs__setup As Bitmap
    Private _image16_Error As Bitmap
    Private _image16_Warning As Bitmap
    Private _image16_Info As Bitmap

    ''' <summary>
    ''' Holds the same bitmaps in the same order as the tab ImageList, so a position found here by
    ''' getImageIndex is also the ImageList index.
    ''' </summary>
    Private _image16_list As New List(Of Bitmap)


    Public Sub New()

        ' dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        _image16_Fazit = Common.DeviceManager.Images.DeviceManger.Image_ok_16
        _image16_USBs = Common.DeviceManager.Images.DeviceManger.Image_USB_presented_16
        _image16_DRVs__installed = Common.DeviceManager.Images.DeviceManger.Image_setup_16
        _image16_DRVs__setup = Common.DeviceManager.Images.DeviceManger.Image_setup_16
        _image16_Error = Common.DeviceManager.Images.DeviceManger.Image_error_16
        _image16_Warning = Common.DeviceManager.Images.DeviceManger.Image_warning_16
        _image16_Info = Common.DeviceManager.Images.DeviceManger.Image_info_16

        ' Each Images.Add below is paired with an _image16_list.Add in the same order; adding,
        ' removing or reordering one without the other shifts the icons shown on the tabs.
        Me._tabControl.ImageList = New ImageList
        '
        ' Image-Index_1 (Fazit)
        Me._tabControl.ImageList.Images.Add(_image16_Fazit)
        _image16_list.Add(_image16_Fazit)
        ' Image-Index_2 (USBs)
        Me._tabControl.ImageList.Images.Add(_image16_USBs)
        _image16_list.Add(_image16_USBs)
        ' Image-Index_3 (DRV__installed)
        Me._tabControl.ImageList.Images.Add(_image16_DRVs__installed)
        _image16_list.Add(_image16_DRVs__installed)
        ' Image-Index_4 (DRV__setup)
        Me._tabControl.ImageList.Images.Add(_image16_DRVs__setup)
        _image16_list.Add(_image16_DRVs__setup)
        ' Image-Index_5 (error)
        Me._tabControl.ImageList.Images.Add(_image16_Error)
        _image16_list.Add(_image16_Error)
        ' Image-Index_6 (warning)
        Me._tabControl.ImageList.Images.Add(_image16_Warning)
        _image16_list.Add(_image16_Warning)
        ' Image-Index_7 (info)
        Me._tabControl.ImageList.Images.Add(_image16_Info)
        _image16_list.Add(_image16_Info)

        ' The manager receives this control; the list windows, the summary window and every notify
        ' window below take their data from this one instance.
        Me._deviceManager = New DeviceManager(Me)

        Me._window_USBs.Items = Me._deviceManager.USBs
        Me._window_DRVs__installed.Items = Me._deviceManager.DriverPackages__installed
        Me._window_DRVs__setup.Items = Me._deviceManager.DriverPackages__setup
        _window_Fazit.T = Me._deviceManager

        _window_progress_DRVs__setup = _
            New DeviceManagerNotifyWindow__Progress(Me, Enums.TNotifyOwner.DRVs__setup, _
                            _deviceManager.DriverPackages__setup.Progress, _deviceManager)
        _window_progress_DRVs__installed = _
            New DeviceManagerNotifyWindow__Progress(Me, Enums.TNotifyOwner.DRVs__inst, _
                            _deviceManager.DriverPackages__installed.Progress, _deviceManager)
        _window_progress_USBs = _
            New DeviceManagerNotifyWindow__Progress(Me, Enums.TNotifyOwner.USBs, _
                            _deviceManager.USBs.Progress, _deviceManager)
        _window_waitSignal_devcon = _
            New DeviceManagerNotifyWindow__WaitSignal__Wrapper(Me, _deviceManager.Devcon)
        _window_waitSignal_dpinst = _
            New DeviceManagerNotifyWindow__WaitSignal__Wrapper(Me, _deviceManager.DPInst)
        _window_waitSignal_deviceManager = New DeviceManagerNotifyWindow__WaitSignal__DeviceManager(Me, _deviceManager)
        _window_drvInstaller = New DeviceManagerNotifyWindow__drvInstaller(Me, _deviceManager)
        _window_waitSignal_findSolution = New DeviceManagerNotifyWindow__WaitSignal__FindSolution(Me, _deviceManager)
        _messageBoxWindow = New DeviceManagerNotifyWindow__MessageBox(Me, _deviceManager)

        ' Sets the tab captions and icons before any page is shown, so the first layout already
        ' carries counts.
        setStateTappages()

        ' The four distinct bits add up to 30, which equals Window.All; going through the setter
        ' also fills the tab control for the first time.
        ShownWindows = CType(Window.Fazit + Window.DRVs_setup + Window.DRVs_installed + Window.USBs, Window)

    End Sub

#Region "notify events (Notifys)"


    ''' <summary>
    ''' The manager may raise this off the UI thread; setStateTappages itself handles the thread
    ''' switch.
    ''' </summary>
    Private Sub _deviceManager__Refreshed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _deviceManager._Refreshed
        Call setStateTappages()
    End Sub


#End Region '"notify events (Notifys)"

#Region "notify events (language)"


    Private Sub _deviceManager__LanguageChanged(ByVal sender As Object, ByVal e As Core.EventArgs.LanguageChangedEventArgs) Handles _deviceManager._LanguageChanged
        Call setStateTappages()
    End Sub

#End Region '"notify events (language)"

#Region "device Display"

    ''' <summary>
    ''' Rebuilds all four tab headers from the current item and notification counts.
    ''' </summary>
    Private Sub setStateTappages()

        ' When called from a worker thread, reruns itself synchronously on the UI thread and
        ' returns, so the tab pages are only touched on their owning thread.
        If (Me.InvokeRequired) Then
            Me.Invoke(New ThreadStart(AddressOf setStateTappages))
            Exit Sub
        End If

        ' English captions are the fallback; each is also passed to Language.Get as its default
        ' when a language is set.
        Dim fazitText As String = "Summary"
        Dim drv__setupText As String = "DRV(setup)"
        Dim drv__installedText As String = "DRV(installed)"
        Dim usbText As String = "USB"

        If (DeviceManager IsNot Nothing) AndAlso _
            (DeviceManager.Language IsNot Nothing) Then
            fazitText = DeviceManager.Language.Get(Enums.TranslateDeviceManager.tabSummary, fazitText)
            drv__setupText = DeviceManager.Language.Get(Enums.TranslateDeviceManager.tabDRV__setup, drv__setupText)
            drv__installedText = DeviceManager.Language.Get(Enums.TranslateDeviceManager.tabDRV__installed, drv__installedText)
            usbText = DeviceManager.Language.Get(Enums.TranslateDeviceManager.tabUSB, usbText)
        End If

        Try

            ' Passing -1 as the count tells setStateImage to treat this as the summary tab and
            ' count notifications instead of items.
            setStateImage(Me._tabpage_fazit, DeviceManager, -1, fazitText, fazitText, _image16_Fazit)
            setStateImage(Me._tabpage_USBs, DeviceManager.USBs.NotificationsObject, _
                          DeviceManager.USBs.Count, usbText, usbText, _image16_USBs)
            setStateImage(Me._tabpage_DRVs__installed, DeviceManager.DriverPackages__installed.NotificationsObject, _
                          DeviceManager.DriverPackages__installed.Count, drv__installedText, drv__installedText, _image16_DRVs__installed)
            setStateImage(Me._tabpage_DRVs__setup, DeviceManager.DriverPackages__setup.NotificationsObject, _
                          DeviceManager.DriverPackages__setup.Count, drv__setupText, drv__setupText, _image16_DRVs__setup)


        Catch ex As Exception
            ' If the manager is Nothing, the summary call already throws when it reads T.Notifies,
            ' so the error goes to a plain message box.
            If (DeviceManager Is Nothing) Then
                MsgBox(ex.Message, MsgBoxStyle.Critical)
            Else
                DeviceManager.ShowException(ex)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Sets one tab's caption as "(count) text" and chooses its icon. A count of -1 marks the
    ''' summary tab, which gets no icon and counts only the notifications accepted by canAddNotify.
    ''' Example: 3 notifications with 2 accepted gives "(2) Summary". Any other count uses the
    ''' default image's index and the singular text when the count is exactly 1.
    ''' </summary>
    Private Sub setStateImage(ByVal tabPage As TabPage, _
                              ByVal T As INTERFACEs.IT, _
                              ByVal itemCount As Integer, _
                              ByVal singleHeaderText As String, _
                              ByVal pluralHeaderText As String, _
                              ByVal defaultImage As Bitmap)

        If (itemCount = -1) Then
            tabPage.ImageIndex = -1
            itemCount = 0

            ' Iterates the collection returned by Copy() rather than T.Notifies itself.
            Dim __notifies As TNotifyCollection = T.Notifies.Copy()
            For Each notify As INTERFACEs.IUserNotify In __notifies
                If (Common.DeviceManager.Functions.DeviceManger.canAddNotify(notify)) Then
                    itemCount += 1
                End If
            Next

            ' The summary header always uses the plural text, even for a count of 1.
            tabPage.Text = String.Format("({0}) {1}", itemCount, pluralHeaderText)

        Else
            tabPage.ImageIndex = getImageIndex(defaultImage)
            If (itemCount = 1) Then
                tabPage.Text = String.Format("({0}) {1}", itemCount, singleHeaderText)

            Else
                tabPage.Text = String.Format("({0}) {1}", itemCount, pluralHeaderText)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Linear search by reference identity, not by pixel content; when two fields hold the same
    ''' object the first position wins, and -1 (TabPage's "no image" value) is returned when nothing
    ''' matches.
    ''' </summary>
    Private Function getImageIndex(ByVal image As Image) As Integer
        For i As Integer = 0 To _image16_list.Count - 1
            If (_image16_list.Item(i) Is image) Then
                Return i
            End If
        Next

        Return -1
    End Function


    Public ReadOnly Property DeviceManager As INTERFACEs.IDeviceManager
        Get
            Return _deviceManager
        End Get
    End Property

#End Region '"device Display"

    Private _shownWindows As Window
    Public Property ShownWindows As Window
        Get
            Return _shownWindows
        End Get
        Set(value As Window)
            _shownWindows = value
            setStateTabpagesVisible()
        End Set
    End Property
    ''' <summary>
    ''' -1 means no request; it is not a defined Window member. The request is read once by the next
    ''' rebuild and then reset.
    ''' </summary>
    Friend _userWantedWindow As Window = -1
    ''' <summary>
    ''' Removes all pages and re-adds the ones flagged in ShownWindows, always in the order summary,
    ''' setup, installed, USB, whatever order the flags were given in.
    ''' </summary>
    Private Sub setStateTabpagesVisible()
        Dim selectetTapage As TabPage = Me._tabControl.SelectedTab

        ' Only a single-page value selects a page here; a combined or unknown value leaves the
        ' currently selected page as the candidate.
        Select Case _userWantedWindow
            Case Window.DRVs_setup
                selectetTapage = _tabpage_DRVs__setup
            Case Window.DRVs_installed
                selectetTapage = _tabpage_DRVs__installed
            Case Window.Fazit
                selectetTapage = _tabpage_fazit
            Case Window.USBs
                selectetTapage = _tabpage_USBs
        End Select
        _userWantedWindow = -1

        Me._tabControl.Controls.Clear()
        If ((ShownWindows And Window.Fazit) = Window.Fazit) Then
            Me._tabControl.Controls.Add(Me._tabpage_fazit)
        End If
        If ((ShownWindows And Window.DRVs_setup) = Window.DRVs_setup) Then
            Me._tabControl.Controls.Add(Me._tabpage_DRVs__setup)
        End If
        If ((ShownWindows And Window.DRVs_installed) = Window.DRVs_installed) Then
            Me._tabControl.Controls.Add(Me._tabpage_DRVs__installed)
        End If
        If ((ShownWindows And Window.USBs) = Window.USBs) Then
            Me._tabControl.Controls.Add(Me._tabpage_USBs)
        End If


        ' If the candidate page was not re-added, selection falls back to the summary page.
        If (_tabControl.Controls.Contains(selectetTapage)) Then
            Me._tabControl.SelectedTab = selectetTapage
        Else
            Me._tabControl.SelectedTab = _tabpage_fazit
        End If

    End Sub

    Private _fazitInfoScreen As Object

End Class

End Namespace
