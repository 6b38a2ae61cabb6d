Imports DALDATOR.Devices.Forms.Interfaces

Namespace DALDATOR.Devices.Forms
''' <summary>
''' Holds a list of DeviceParameterContainer.
''' Which is a list of DeviceParameterComboBox which presents the Parameters of all given Py.
''' Only one Py is presented to the user with its tab page containing a DeviceParameterContainer.
''' The DeviceParameterContainer contains a list of the PresentedSourceElements of one given Py.
''' </summary>
''' <remarks></remarks>
<System.ComponentModel.ToolboxItem(False)> _
Public Class DeviceParameterTabControl
    Inherits DeviceTabControlHost

    ''' <summary>
    ''' Init with template.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' The typed Nothing selects the constructor overload that takes
        ' DevicePresentationSettings.
        MyBase.New(New DeviceTabControlPresentation(CType(Nothing, DALDATOR.Devices.Forms.Settings.DevicePresentationSettings)))
    End Sub

    ''' <summary>
    ''' Descendants will overwrite this sub if it is necessary
    ''' to remove some unused tabpages.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub UpdateTabPagesDeviceCollection()
    End Sub

    Private Sub DeviceParameterToolTabControl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SelectedIndexChanged
        ' While discovering or loading from file, pages are removed and added. Those selection
        ' changes must not overwrite PresentedSourceObject.
        If Me.Presentation Is Nothing OrElse _
           Me.Presentation.DiscoverRunning OrElse _
           Me.Presentation.LoadFromFileRunning Then Exit Sub

        ' With no tab left, the presentation shows no device.
        If Me.SelectedTab Is Nothing Then
            Me.Presentation.PresentedSourceObject = Nothing
        Else
            ' Every page is expected to be a TabPageEx. Any other TabPage type throws
            ' InvalidCastException here.
            Me.Presentation.PresentedSourceObject = DirectCast(Me.SelectedTab, DeviceParameterTabControl.TabPageEx).SourceObject
        End If
    End Sub

    ''' <summary>
    ''' Only the template's runtime type is used, never the template instance. That type needs a
    ''' public constructor taking a single Py.
    ''' </summary>
    Protected Overridable Function CreateTapPageEx(ByVal py As Py)
        If Me.DeviceParameterContainerTemplate Is Nothing Then
            Return New TabPageEx(py, New DeviceParameterContainer(py, Me.DeviceParameterElementTemplate), Me)
        Else
            Return New TabPageEx(py, _
                               CType(System.Activator.CreateInstance(Me.DeviceParameterContainerTemplate.GetType, py), DeviceParameterContainer), _
                               Me)
        End If

    End Function

    Public Overridable Property DeviceParameterContainerTemplate() As DeviceParameterContainer

    Public Overridable Property DeviceParameterElementTemplate() As IDevicePresentationTool

    ''' <summary>
    ''' Updates the tab pages when the source object of the presentation raises an event.
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub _presentation_SourceObjectRaisingEvent(ByVal e As RaiseEventArgs) Handles _presentation.SourceObjectRaisingEvent
        If Me.InvokeRequired Then
            ' This re-enters on the UI thread and blocks the raising thread until the tab pages
            ' are updated.
            Me.Invoke(New System.Threading.WaitCallback(AddressOf _presentation_SourceObjectRaisingEvent), e)
        Else
            Select Case e.EventName
                Case Enums.EventName.ALL_BUT_REMOVED
                Case Enums.EventName.DiscoverBegin, _
                     Enums.EventName.LOADPENDING
                    ' Pending discover, load or unload clears all pages before the new device data
                    ' arrives.
                    DisposeTabPages()
                Case Enums.EventName.UNLOADPENDING
                    DisposeTabPages()
                Case Enums.EventName.SelectedSourceObjectChanged
                    UpdateTabPages()
                Case Enums.EventName.REMOVED
                    ' Only a Generic removal rebuilds the pages; other reasons are ignored. e.e
                    ' must be an UpdatePresentationEventArgs or the cast throws.
                    Select Case CType(e.e, UpdatePresentationEventArgs).Reason
                        Case UpdatePresentationReason.Generic
                            DisposeTabPages()
                            UpdateTabPages()
                    End Select
                Case Else
            End Select
        End If
    End Sub

    Protected Overridable Sub DisposeTabPages()
        ' A nonzero count converts to True. Disposing a page removes it from TabPages, so index 0
        ' is always the next page, and the recursion depth equals the page count.
        If Me.TabPages.Count Then
            Me.TabPages.Item(0).Dispose()
            Me.DisposeTabPages()
        End If
    End Sub

    Protected Overridable Sub UpdateTabPages()
        If Me.Presentation Is Nothing Then Exit Sub

        ' Only the currently presented device gets a tab here.
        Me.TryAddTabPageBySourceObjct(Me.Presentation.PresentedSourceObject)
    End Sub

    Protected Overridable Sub TryAddTabPageBySourceObjct(ByVal py As Py)
        If py Is Nothing Then Exit Sub

        ' Pages are matched by reference, so the same py never gets two tabs. The page is selected
        ' either way.
        Dim tab As DeviceTabPageHost = Me.GetTabPageBySourceObjct(py)
        If tab Is Nothing Then
            tab = Me.CreateTapPageEx(py)
            Me.TabPages.Add(tab)
        End If

        ' Selecting fires SelectedIndexChanged, which writes the same py back as
        ' PresentedSourceObject.
        Me.SelectedTab = tab
    End Sub

    Protected Overridable Function GetTabPageBySourceObjct(ByVal py As Py)
        ' The loop variable casts each page, so a page that is not a TabPageEx throws
        ' InvalidCastException.
        For Each t As TabPageEx In Me.TabPages
            If t.SourceObject Is py Then
                Return t
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Presents and represents a Device with the help of a DeviceParameterContainer.
    ''' Only one SourceObject is active in this class.
    ''' </summary>
    ''' <remarks></remarks>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Class TabPageEx
        Inherits DeviceTabPageHost

        ''' <summary>
        ''' Infinite ctr to supporte te designer.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Creation of the parameter container and the contextmenu for the tabpage.
        ''' MenuStrip with close all tabs if more than 2 and close one tab if there is more than 1.
        ''' </summary>
        ''' <param name="py"></param>
        ''' <param name="parametercontainer"></param>
        ''' <param name="tabcontrol"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal py As Py, ByVal parametercontainer As DeviceParameterContainer, ByVal tabcontrol As System.Windows.Forms.TabControl)
            ' Refresh acts on this tab's container, while the close items act on the whole tab
            ' control. Close all is aligned to the right.
            MyBase.New(New System.Windows.Forms.ToolStripItem() {New DALDATOR.Devices.Forms.MenuStrip.DeviceParameterMenuStripItemParametrizingRefresh(parametercontainer), _
                                                  New DALDATOR.Devices.Forms.MenuStrip.DeviceParameterMenuStripItemParametrizingCloseThis(tabcontrol), _
                                                  New DALDATOR.Devices.Forms.MenuStrip.DeviceParameterMenuStripItemParametrizingCloseAll(tabcontrol) With {.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right}})
            ' Assigning the WithEvents field attaches _py_EventRaised. It must precede
            ' RefreshPresentation so the title can use the py.
            Me._py = py
            Me.ParameterContainer = parametercontainer
            Me.RefreshPresentation()
        End Sub

        ''' <summary>
        ''' Disposing the contained Py.
        ''' </summary>
        ''' <param name="disposing"></param>
        ''' <remarks></remarks>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            MyBase.Dispose(disposing)
            ' Clearing the WithEvents field detaches _py_EventRaised, so a disposed page gets no
            ' more device events.
            Me._py = Nothing
        End Sub

        ''' <summary>
        ''' Host for the parameter container of this tab.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overridable Property ParameterContainer() As DeviceParameterContainer
            Set(ByVal value As DeviceParameterContainer)
                ' The container is added only when it differs, so assigning the same container
                ' twice does not add it again.
                If Not Me._parameterToolContainer Is value Then
                    Me._parameterToolContainer = value
                    If Not value Is Nothing Then
                        value.Dock = System.Windows.Forms.DockStyle.Fill
                        Me.Controls.Add(value)
                    End If
                End If
            End Set
            Get
                Return Me._parameterToolContainer
            End Get
        End Property
        ''' <summary>
        ''' Property for this tabpage.
        ''' </summary>
        ''' <remarks></remarks>
        Private _parameterToolContainer As DeviceParameterContainer

        ''' <summary>
        ''' ToolSourceObjectProperty which is presented to the user.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overridable ReadOnly Property SourceObject() As Py
            Get
                Return Me._py
            End Get
        End Property
        ''' <summary>
        ''' Provides an encapsulation to the SourceObject of this TabPage.
        ''' </summary>
        ''' <remarks></remarks>
        Friend WithEvents _py As Py

        ''' <summary>
        ''' EventRaised of SourceObject to update the _eprog property.
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub _py_EventRaised(ByVal sender As Object, ByVal e As RaiseEventArgs) Handles _py.EventRaised
            ' The py can raise events on behalf of other objects. Only events whose source
            ' resolves to this tab's py are handled, and this needs ParameterContainer to be set.
            If Me.ParameterContainer.Presentation.GetSourceObjectFromRaisedEvent(e) IsNot Me._py Then Exit Sub
            Select Case e.EventName
                Case Enums.EventName.UNLOADCOMPLETED, Enums.EventName.DISPOSED
                    ' While a discover is pending or running, the page stays open despite the
                    ' unload.
                    If Me._py.DiscoverPending OrElse Me._py.DiscoverRunning Then Exit Sub
                    If Me.IsDisposed Then Exit Sub
                    ' Disposing removes the page from the tab control, which must happen on the UI
                    ' thread.
                    If Me.InvokeRequired Then
                        Me.Invoke(New System.Threading.ThreadStart(AddressOf MyBase.Dispose))
                    Else
                        MyBase.Dispose()
                    End If
                Case Enums.EventName.LOADCOMPLETED
                    ' Loads not marked ToolVisible leave the title untouched.
                    If Not CType(e.e, LoadCompletedEventArgs).ToolVisible Then Exit Sub
                    ' Clearing the progress drops the suffix from the title.
                    Me._eprog = Nothing
                    Me.RefreshPresentation()
                Case Enums.EventName.LOADPROGRESSED
                    If Not CType(e.e, LoadProgressedEventArgs).ToolVisible Then Exit Sub
                    Me._eprog = CType(e.e, ProgressedEventArgs)
                    Me.RefreshPresentation()
                Case Enums.EventName.ACTUALIZED
                    Me.RefreshPresentation()
                Case Else
            End Select
        End Sub

        ''' <summary>
        ''' Updating the descripttion of this TabPage. (text)
        ''' </summary>
        ''' <remarks>Invokes this method, important.</remarks>
        Public Overridable Sub RefreshPresentation()
            ' Events arrive on device threads. The call re-enters on the UI thread and returns, so
            ' Text is only set there.
            If Me.InvokeRequired Then
                Me.Invoke(New System.Threading.ThreadStart(AddressOf Me.RefreshPresentation))
                Exit Sub
            End If
            Dim t As String = Me.MyText
            ' Text is only assigned when it changed, so repeated progress events with the same
            ' text do not reset it.
            If Me.Text <> t Then
                Me.Text = t
            End If
        End Sub
        ''' <summary>
        ''' Returns the SourceObjects ToString or a ProgressedEventArgs
        ''' of the last ProgressedEvent.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property MyText() As String
            Get
                ' If the py's ToString gives "A" and the last progress gives "B", the title is "A
                ' B".
                If Not Me._py Is Nothing AndAlso Not Me._eprog Is Nothing Then
                    Return String.Format("{0} {1}", Me._py.ToString, Me._eprog.ToString)
                ElseIf Not Me._py Is Nothing AndAlso Me._eprog Is Nothing Then
                    Return String.Format("{0}", Me._py.ToString)
                Else
                    ' Without a py the current text is returned, so RefreshPresentation changes
                    ' nothing.
                    Return MyBase.Text
                End If
            End Get
        End Property
        ''' <summary>
        ''' Holds the last ProgressedEvent
        ''' </summary>
        ''' <remarks></remarks>
        Private _eprog As ProgressedEventArgs

    End Class

End Class
End Namespace
