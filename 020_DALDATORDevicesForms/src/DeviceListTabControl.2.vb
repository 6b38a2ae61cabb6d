' Builds tab pages that host device presentation tools. The filter-based AddTabPage picks an
' "Options" menu item for the filter and appends discover and file-load progress bars. It then
' passes through overloads that apply the settings, name the tool control, build a
' DeviceTabPageHost and select it. Tree views have their SelectedElementChanged re-raised as this
' control's own event. File load and save events from the presentation are moved to the UI thread,
' where they restore or store the selected tab index. A shared instance counter is reset when the
' type initialises and decremented on each Dispose.
Imports DALDATOR.Devices.Forms.Settings

Namespace DALDATOR.Devices.Forms
<System.ComponentModel.ToolboxItem(True)> _
Partial Public Class DeviceListTabControl
    Inherits DALDATOR.Devices.Forms.DeviceTabControlHost

    ''' <summary>
    ''' Runs once, before the type is first used, so the counter starts at zero and the log records
    ''' that starting value.
    ''' </summary>
    Shared Sub New()
        DeviceListTabControl.__ctrcounter = 0
        Stars._CoreLog.Write(String.Format("SharedTypeCounter {0}:{1}", GetType(DeviceListTabControl).Name, DeviceListTabControl.__ctrcounter))
    End Sub

    Public Overridable Sub AddTabPage(ByVal text As String, ByVal image As Bitmap, ByVal filter As MenuStrip.Filter, ByVal lv As DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool, ByVal settings As DevicePresentationSettings)
        Dim items As New List(Of ToolStripItem)
        ' Only the Devices, Parameters and Selection filters are handled; any other value throws
        ' before a page or handler is added.
        Select Case filter
            Case MenuStrip.Filter.Devices : items.Add(New DALDATOR.Devices.Forms.MenuStrip.DeviceListMenuStripItems(lv, DALDATOR.Devices.Forms.MenuStrip.Filter.Devices) With {.Text = "Options"})
            Case MenuStrip.Filter.Parameters : items.Add(New DALDATOR.Devices.Forms.MenuStrip.DeviceListMenuStripItems(lv, DALDATOR.Devices.Forms.MenuStrip.Filter.Parameters) With {.Text = "Options"})
            Case MenuStrip.Filter.Selection : items.Add(New DALDATOR.Devices.Forms.MenuStrip.DeviceListMenuStripItems(lv, DALDATOR.Devices.Forms.MenuStrip.Filter.Selection) With {.Text = "Options"})
            Case Else : Throw New NotImplementedException
        End Select

        ' Inside the object initializer, .Height is the new host's own height, so the host spans
        ' this control's width at half its initial height.
        items.Add(New ToolStripControlHost(New DALDATOR.Devices.Forms.DeviceProgressBarDiscover) With {.Size = New Size(Me.Width, CInt(.Height / 2))})
        ' Here the initializer applies to the progress bar rather than its host, so the bar itself
        ' fills and takes half its own initial height.
        items.Add(New ToolStripControlHost(New DALDATOR.Devices.Forms.DeviceProgressBarFileLoad With {.Dock = DockStyle.Fill, .Size = New Size(Me.Width, CInt(.Height / 2))}))
        Me.AddTabPage(text, image, lv, items.ToArray, settings)

        ' Only tree-view tools get their selection changes relayed; other tools are added without
        ' a handler.
        If TypeOf lv Is DeviceListTreeView Then
            AddHandler DirectCast(lv, DeviceListTreeView).SelectedElementChanged, AddressOf _listview_item_SelectedElementChanged
        End If

    End Sub
    Private Sub _listview_item_SelectedElementChanged(sender As Object, e As SelectedElementChangedEventArgs)
        RaiseSelectedElementChanged(e)
    End Sub
    Protected Overridable Sub RaiseSelectedElementChanged(ByVal e As SelectedElementChangedEventArgs)
        RaiseEvent SelectedElementChanged(Me, e)
    End Sub
    ''' <summary>
    ''' Shadows hides any base event of the same name, so handlers attached through a base-type
    ''' reference do not receive these raises.
    ''' </summary>
    Public Shadows Event SelectedElementChanged(ByVal sender As Object, ByVal e As SelectedElementChangedEventArgs)

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
        DeviceListTabControl.__ctrcounter -= 1
    End Sub

    Protected Overridable Sub _presentation_FileStreamLoading(ByVal e As FileStreamLoadingEventArgs)
        ' The key comes from the runtime type name, e.g. "DeviceListTabControl_selectedindex", so
        ' a subclass reads and writes under its own key; the current index goes along as the
        ' second argument.
        Me.SelectedIndex = DirectCast(DirectCast(e, Object), FileStreamLoadEventArgs).Load(String.Format("{0}_selectedindex", Me.GetType.Name), Me.SelectedIndex)
    End Sub
    Protected Overridable Sub _presentation_FileStreamSaving(ByVal e As FileStreamSavingEventArgs)
        DirectCast(DirectCast(e, Object), FileStreamSaveEventArgs).Save(String.Format("{0}_selectedindex", Me.GetType.Name), Me.SelectedIndex)
    End Sub
    Protected Overridable Sub _presentation_SourceObjectRaisingEvent(ByVal e As RaiseEventArgs) Handles _presentation.SourceObjectRaisingEvent

        ' Invoke re-enters this same method on the UI thread and blocks the caller until it
        ' finishes, so the tab index is only touched on the UI thread.
        If Me.InvokeRequired = True Then
            Me.Invoke(New System.Threading.WaitCallback(AddressOf _presentation_SourceObjectRaisingEvent), New Object() {e})
        Else
            ' Event names other than FileLoad and FileSave are ignored.
            Select Case e.EventName
                Case DALDATOR.Enums.EventName.FileLoad : _presentation_FileStreamLoading(e.e)
                Case DALDATOR.Enums.EventName.FileSave : _presentation_FileStreamSaving(e.e)
            End Select
        End If

    End Sub

    Public Overridable Sub AddTabPage(ByVal text As String, ByVal image As Bitmap, _
                                      ByVal tool As DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool, _
                                      ByVal menuitems As ToolStripItem(), _
                                      ByVal settings As DevicePresentationSettings)
        ' Settings are applied before the tool is placed on a page, and the tool must be a Control
        ' or the cast below throws.
        tool.Presentation.ToolSettings = settings
        ' For example, a DeviceListTreeView added with text "Devices" is named
        ' "DeviceListTreeViewDevices".
        DirectCast(tool, Control).Name = String.Format("{0}{1}", tool.GetType.Name, text)
        Me.AddTabPage(text, image, tool, menuitems)
    End Sub
    Public Overridable Sub AddTabPage(ByVal text As String, ByVal image As Bitmap, _
                                      ByVal tool As DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool, _
                                      ByVal menuitems As ToolStripItem())
        ' The TabPage result is assigned to a DeviceTabPageHost, so an override of CreateTabPage
        ' must return that type.
        Dim tp As DeviceTabPageHost = CreateTabPage(text, image, tool, menuitems)
        Me.AddTabPage(tp)
    End Sub

    ''' <summary>
    ''' Each added page becomes the selected tab; the return value is always Nothing.
    ''' </summary>
    Public Overridable Function AddTabPage(ByVal tp As DeviceTabPageHost) As DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool
        Me.TabPages.Add(tp)
        SelectedTab = tp
        Return Nothing
    End Function
    Protected Overridable Function CreateTabPage(ByVal text As String, ByVal image As Bitmap, ByVal tool As DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool, ByVal menuitems As ToolStripItem()) As TabPage
        Dim t As New DeviceTabPageHost(menuitems)
        t.Text = text
        t.Controls.Add(tool)
        With DirectCast(tool, Control)
            .Dock = DockStyle.Fill
        End With
        ' A new image is appended and its index is the last slot, e.g. with 3 images already
        ' present it gets index 3; without an ImageList the image is dropped.
        If Me.ImageList IsNot Nothing AndAlso image IsNot Nothing Then
            Me.ImageList.Images.Add(image)
            t.ImageIndex = Me.ImageList.Images.Count - 1
        End If
        Return t
    End Function
End Class
End Namespace
