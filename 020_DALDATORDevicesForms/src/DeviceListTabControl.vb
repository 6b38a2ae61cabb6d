' Tab control for device presentation tools, where each tool is docked in its own tab page. The
' filter-based AddTabPage builds the page's menu from an Options item and two progress bars. It
' then calls the settings overload, which assigns settings and names the tool. That overload calls
' the menu-items overload, which creates the page through CreateTabPage, adds it and selects it.
' Selection changes from tree-view tools are re-raised as this control's SelectedElementChanged.
' The selected tab index is saved and restored through the presentation's file stream events,
' handled on the UI thread.
Imports System.Drawing
Imports DALDATOR.Devices.Interfaces
Imports System.ComponentModel
Imports DALDATOR.Framework.Interfaces
Imports DALDATOR.Devices.Forms
Imports DALDATOR.Devices.Forms.Interfaces
Imports DALDATOR.APN
Imports DALDATOR.Devices.Forms.Bedienoberflaeche
Imports DALDATOR.Framework.IO


Namespace DALDATOR.Devices.Forms
  <ToolboxItem(True)> _
  Public Class DeviceListTabControl
    Inherits DeviceTabControlHost

Shared __ctrcounter As Integer = 0

    ''' <summary>
    ''' The tabs share one presentation, which presents nothing until a tool of a tab sets it.
    ''' </summary>
    Public Sub New()
        ' Casting Nothing to the settings type makes overload resolution pick the presentation
        ' constructor that takes settings.
        MyBase.New(New DeviceTabControlPresentation(CType(Nothing, DALDATOR.Devices.Forms.Settings.DevicePresentationSettings)))
    End Sub

#Region "Properties"
    Public Overridable Shadows Sub AddTabPage(ByVal text As System.String, image As Bitmap, filter As MenuStrip.Filter, ByVal lv As IDevicePresentationTool, ByVal settings As Forms.Settings.DevicePresentationSettings)
      Dim menu As New List(Of ToolStripItem)
      ' The three accepted filters differ only in the filter value handed to the menu item; any
      ' other value throws before a page is built.
      Select Case filter
        Case MenuStrip.Filter.Devices
          menu.Add(New MenuStrip.DeviceListMenuStripItems(lv, MenuStrip.Filter.Devices) With {.Text = "Options"})
        Case MenuStrip.Filter.Parameters
          menu.Add(New MenuStrip.DeviceListMenuStripItems(lv, MenuStrip.Filter.Parameters) With {.Text = "Options"})
        Case MenuStrip.Filter.Selection
          menu.Add(New MenuStrip.DeviceListMenuStripItems(lv, MenuStrip.Filter.Selection) With {.Text = "Options"})
        Case Else
          Throw New NotImplementedException
      End Select

      ' Inside the With initializer, .Height is the new host's own height, so the bar gets half of
      ' it; its width follows this control's current width.
      menu.Add(New ToolStripControlHost(New DeviceProgressBarDiscover) With {.Size = New Size(Me.Width, CInt(.Height / 2))})
      ' Here .Height belongs to the file-load progress bar being initialized, not to the host.
      menu.Add(New ToolStripControlHost(New DeviceProgressBarFileLoad With {.Dock = DockStyle.Fill, .Size = New Size(Me.Width, CInt(.Height / 2))}))

      Me.AddTabPage(text, image, lv, menu.ToArray, settings)

      ' Only tree-view tools are forwarded; other tool types raise no SelectedElementChanged
      ' through this control.
      If TypeOf lv Is DeviceListTreeView Then AddHandler DirectCast(lv, DeviceListTreeView).SelectedElementChanged, AddressOf _listview_item_SelectedElementChanged
    End Sub
    Private Sub _listview_item_SelectedElementChanged(ByVal sender As Object, ByVal e As SelectedElementChangedEventArgs)
      Me.RaiseSelectedElementChanged(e)
    End Sub
    Protected Overridable Sub RaiseSelectedElementChanged(ByVal e As SelectedElementChangedEventArgs)
      RaiseEvent SelectedElementChanged(Me, e)
    End Sub
    Public Event SelectedElementChanged(ByVal sender As Object, ByVal e As SelectedElementChangedEventArgs)

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
      MyBase.Dispose(disposing)
      __ctrcounter -= 1
    End Sub
    Protected Overridable Sub _presentation_FileStreamLoading(ByVal e As FileStreamLoadingEventArgs)
      ' The key is the runtime type name plus "_selectedindex", so subclasses keep separate
      ' entries; the current index, as text, is the second argument to Load.
      Me.SelectedIndex = CType(e.Load(String.Format("{0}_selectedindex", Me.GetType.Name), CStr(Me.SelectedIndex)), Integer)
    End Sub
    Protected Overridable Sub _presentation_FileStreamSaving(ByVal e As FileStreamSavingEventArgs)
      ' Uses the same key that the loading handler reads, so a saved index comes back on the next
      ' load.
      e.Save(String.Format("{0}_selectedindex", Me.GetType.Name), CStr(Me.SelectedIndex))
    End Sub
    Protected Overridable Sub _presentation_SourceObjectRaisingEvent(ByVal e As DALDATOR.Devices.RaiseEventArgs) Handles _presentation.SourceObjectRaisingEvent
      ' Events may arrive off the UI thread; Invoke re-enters this method on the UI thread and
      ' waits for it, so SelectedIndex is only changed there.
      If Me.InvokeRequired Then
        Me.Invoke(New Threading.WaitCallback(AddressOf _presentation_SourceObjectRaisingEvent), New Object() {e})
      Else
        ' Event names other than these two are ignored.
        Select Case e.EventName
          Case Enums.EventName.FileStreamLoading
            _presentation_FileStreamLoading(CType(e.e, FileStreamLoadingEventArgs))
          Case Enums.EventName.FileStreamSaving
            _presentation_FileStreamSaving(CType(e.e, FileStreamSavingEventArgs))
        End Select
      End If
    End Sub
    Public Overridable Shadows Sub AddTabPage(ByVal text As System.String, ByVal image As Bitmap, ByVal tool As IDevicePresentationTool, ByVal menuitems() As ToolStripItem, ByVal settings As Forms.Settings.DevicePresentationSettings)
      ' Settings reach the tool's presentation before the page exists.
      tool.Presentation.ToolSettings = settings
      ' The name joins the tool type and the tab text, e.g. DeviceListTreeView and "Devices" give
      ' "DeviceListTreeViewDevices".
      DirectCast(tool, Control).Name = String.Concat(tool.GetType.Name, text)
      Me.AddTabPage(text, image, tool, menuitems)
    End Sub

    Public Overridable Shadows Sub AddTabPage(ByVal text As System.String, ByVal image As Bitmap, ByVal tool As IDevicePresentationTool, ByVal menuitems() As ToolStripItem)
      ' CreateTabPage builds a DeviceTabPageHost, which is the type this overload expects.
      Me.AddTabPage(Me.CreateTabPage(text, image, tool, menuitems))
    End Sub
    Public Overridable Shadows Function AddTabPage(ByVal tp As DeviceTabPageHost) As IDevicePresentationTool
      ' The newest page becomes the visible one; the function always returns Nothing.
      Me.TabPages.Add(tp)
      Me.SelectedTab = tp
      Return Nothing
    End Function
    Protected Overridable Shadows Function CreateTabPage(ByVal text As System.String, ByVal image As Bitmap, ByVal tool As IDevicePresentationTool, ByVal menuitems() As ToolStripItem) As TabPage
      Dim ctp As New DeviceTabPageHost(menuitems)
      ctp.Text = text
      ctp.Controls.Add(tool)
      DirectCast(tool, Control).Dock = DockStyle.Fill
      ' The image is attached only when both an ImageList and an image exist; appended last, e.g.
      ' the third image gets index 2.
      If Me.ImageList IsNot Nothing AndAlso image IsNot Nothing Then
        Me.ImageList.Images.Add(image)
        ctp.ImageIndex = Me.ImageList.Images.Count - 1
      End If
      Return ctp
    End Function

#End Region

  End Class
End Namespace
