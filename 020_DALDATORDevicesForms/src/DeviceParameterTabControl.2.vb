' A tab control that shows one tab per source object (Py), with each tab holding a
' DeviceParameterContainer. Events from the shared presentation drive it: close, closing and
' unlock dispose all tabs, and a completed load adds or selects the tab for the presented source
' object. A presented-object change replaces every tab with a single tab for the new object. In
' the other direction, selecting a tab writes that tab's Py back into
' Presentation.PresentedSourceObject. Each TabPageEx watches its own Py, disposes itself after an
' object property is set or read, and shows load progress in its title.
Imports DALDATOR.Framework.Core

Namespace DALDATOR.Devices.Forms
<System.ComponentModel.ToolboxItem(False)> _
Public Class DeviceParameterTabControl
    Inherits DeviceTabControlHost
    Public Sub New()
        MyBase.New(New DeviceTabControlPresentation(Nothing))
    End Sub


    ''' <summary>
    ''' Left empty, so the base class's tab update does nothing here; tabs are managed only by the
    ''' presentation event handler.
    ''' </summary>
    Protected Overrides Sub UpdateTabPagesDeviceCollection()
    End Sub

    Protected Overridable Sub _presentation_SourceObjectRaisingEvent(ByVal e As RaiseEventArgs) Handles _presentation.SourceObjectRaisingEvent


        ' Events may arrive off the UI thread, so the handler re-invokes itself on the UI thread
        ' before it touches TabPages.
        If Me.InvokeRequired Then
            Invoke(New Threading.WaitCallback(AddressOf _presentation_SourceObjectRaisingEvent), New Object() {e})

        Else

            ' Cmdreset is matched so that it falls into no other branch and leaves the tabs
            ' unchanged.
            If e.EventName = EventName.Cmdreset Then

            ElseIf e.EventName = EventName.Cmdclose OrElse
                e.EventName = EventName.Cmdclosing Then

                DisposeTabPages()

            ElseIf e.EventName = EventName.Cmdunlocked Then
                DisposeTabPages()
            ElseIf e.EventName = EventName.Dpypyrloadcompleted Then
                UpdateTabPages()
            ElseIf e.EventName = EventName.Cmdpresentationsource Then

                ' Only the PresentedObjectChanged reason is handled. Disposing first means the new
                ' object always gets a freshly built tab, even if a tab for it existed before.
                Select Case CType(e.e, UpdatePresentationEventArgs).Reason
                    Case UpdatePresentationReason.PresentedObjectChanged
                        DisposeTabPages()
                        UpdateTabPages()

                End Select

            End If
        End If
    End Sub

    ''' <summary>
    ''' Disposes the first tab and recurses until none are left. This ends because disposing a
    ''' WinForms control removes it from its parent's collection. Each tab costs one level of
    ''' recursion.
    ''' </summary>
    Protected Overridable Sub DisposeTabPages()
        If TabPages.Count = 0 Then Return

        TabPages(0).Dispose()
        DisposeTabPages()

    End Sub

    Protected Overridable Sub UpdateTabPages()
        If Me.Presentation Is Nothing Then Exit Sub
        TryAddTabPageBySourceObjct(Me.Presentation.PresentedSourceObject)
    End Sub


    ''' <summary>
    ''' A Nothing Py is ignored. An existing tab for the Py is reused; otherwise a new one is
    ''' created and added. The tab is selected in either case, which fires SelectedIndexChanged.
    ''' </summary>
    Protected Overridable Sub TryAddTabPageBySourceObjct(ByVal py As Py)
        If py Is Nothing Then Exit Sub

        Dim tp As DeviceTabPageHost = CType(GetTabPageBySourceObjct(py), DeviceTabPageHost)
        If tp Is Nothing Then
            tp = CreateTapPageEx(py)
            TabPages.Add(tp)
        End If

        SelectedTab = tp
    End Sub

    Protected Overridable Function GetTabPageBySourceObjct(ByVal py As Py) As Object

        For Each tp As DeviceParameterTabControl.TabPageEx In TabPages
            ' Tabs are matched by reference identity of the Py, not by equality.
            If tp.SourceObject Is py Then Return tp
        Next

        Return Nothing
    End Function

    Protected Overridable Function CreateTapPageEx(ByVal py As Py) As Object
        ' Without a container template, a default DeviceParameterContainer is built using
        ' DeviceParameterElementTemplate. With a template, a new instance of the template's
        ' runtime type is created by reflection, passing only py. That type therefore needs a
        ' public constructor taking a single Py, and the template instance itself is never placed
        ' in a tab.
        If Me.DeviceParameterContainerTemplate Is Nothing Then

            Return New DeviceParameterTabControl.TabPageEx(py _
                        , New DeviceParameterContainer(py, Me.DeviceParameterElementTemplate) _
                        , Me)

        Else

            Return New DeviceParameterTabControl.TabPageEx(py _
            , CType(System.Activator.CreateInstance(Me.DeviceParameterContainerTemplate.GetType(), New Object() {py}),  _
                    DeviceParameterContainer) _
            , Me)

        End If

    End Function

    Public Overridable Property DeviceParameterContainerTemplate As DeviceParameterContainer
    Public Overridable Property DeviceParameterElementTemplate As Interfaces.IDevicePresentationTool

    Private Sub DeviceParameterToolTabControl_SelectedIndexChanged(sender As Object, e As System.EventArgs) _
        Handles Me.SelectedIndexChanged

        ' While a discover or a load from file runs, tab switches are not fed back into the
        ' presentation.
        If Me.Presentation IsNot Nothing AndAlso Me.Presentation.DiscoverRunning Then Exit Sub

        If Presentation.LoadFromFileRunning Then Return

        If SelectedTab Is Nothing Then
            ' No selected tab, for example after all pages are disposed, clears the presented
            ' source object.
            Me.Presentation.PresentedSourceObject = Nothing
        Else
            Me.Presentation.PresentedSourceObject = CType(SelectedTab, DeviceParameterTabControl.TabPageEx).SourceObject

        End If

    End Sub


    ''' <summary>
    ''' Tab page that owns one Py and one parameter container. Its strip holds refresh, close-this
    ''' and close-all items, with the last one right-aligned.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Class TabPageEx
        Inherits DeviceTabPageHost
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal py As Py, ByVal parametercontainer As DeviceParameterContainer, ByVal tabcontrol As System.Windows.Forms.TabControl)
            MyBase.New(New System.Windows.Forms.ToolStripItem() {New Forms.MenuStrip.DeviceParameterMenuStripItemParametrizingRefresh(parametercontainer), _
                New Forms.MenuStrip.DeviceParameterMenuStripItemParametrizingCloseThis(tabcontrol), _
                New Forms.MenuStrip.DeviceParameterMenuStripItemParametrizingCloseAll(tabcontrol) With {.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right}})
            ' _py is set before RefreshPresentation so the first title already uses the Py's text.
            _py = py
            ParameterContainer = parametercontainer
            RefreshPresentation()
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            MyBase.Dispose(disposing)

            ' Setting a WithEvents field to Nothing detaches its handlers, so a disposed page
            ' stops reacting to the Py's events.
            _py = Nothing
        End Sub

        Private _parameterToolContainer As DeviceParameterContainer

        Public Overridable Property ParameterContainer As DeviceParameterContainer
            Get
                Return _parameterToolContainer

            End Get
            Set(value As DeviceParameterContainer)
                ' Assigning the same container again does nothing. A new container is docked to
                ' fill the page and added to its controls.
                If _parameterToolContainer Is value Then Exit Property

                _parameterToolContainer = value
                If value IsNot Nothing Then
                    value.Dock = DockStyle.Fill
                    Me.Controls.Add(value)
                End If

            End Set
        End Property

        Public Overridable ReadOnly Property SourceObject As Py
            Get
                Return _py
            End Get
        End Property

        Friend WithEvents _py As Py

        Private Sub _py_EventRaised(sender As Object, e As RaiseEventArgs) Handles _py.EventRaised

            ' Ignores events whose source object, as resolved by the container's presentation, is
            ' not this page's Py, since the same Py may relay events for other objects.
            If ParameterContainer.Presentation.GetSourceObjectFromRaisedEvent(e) IsNot _py Then Exit Sub

            Select Case e.EventName
                Case DALDATOR.Framework.Core.EventName.Dpyaftersetobjectproperty _
                    , DALDATOR.Framework.Core.EventName.Dpyafterreadobjectproperty

                    ' After a property is set or read on the Py, the page disposes itself and so
                    ' leaves the tab control. This is skipped while a discover is pending or
                    ' running.
                    If _py.DiscoverPending Then Exit Sub
                    If _py.DiscoverRunning Then Exit Sub

                    If Not Me.IsDisposed Then

                        If Me.InvokeRequired Then
                            Invoke(New Threading.ThreadStart(AddressOf Dispose))

                        Else
                            Dispose()

                        End If
                    End If

                Case EventName.Pyrafterloadandshow
                    ' Events with ToolVisible False leave the title alone. Clearing _eprog after
                    ' loading drops the progress text from the title.
                    If CType(e.e, LoadCompletedEventArgs).ToolVisible = False Then Exit Sub
                    _eprog = Nothing
                    Me.RefreshPresentation()

                Case EventName.Pyrbeforeloadandshow
                    If CType(e.e, LoadProgressedEventArgs).ToolVisible = False Then Exit Sub
                    ' Storing the progress arguments makes MyText append them to the title.
                    _eprog = CType(e.e, ProgressedEventArgs)
                    RefreshPresentation()

                Case EventName.Dpeconfigchanged
                    RefreshPresentation()

            End Select

        End Sub

        ''' <summary>
        ''' Progress of a running load. While it is not Nothing, MyText appends its text after the
        ''' Py's text.
        ''' </summary>
        Friend _eprog As DALDATOR.Framework.Core.ProgressedEventArgs

        Public Overridable Sub RefreshPresentation()

            If Me.InvokeRequired Then
                Invoke(New Threading.ThreadStart(AddressOf RefreshPresentation))
                Return
            End If

            Dim ntext As String = MyText

            If Me.Text <> ntext Then
                Me.Text = ntext

            End If

        End Sub

        ''' <summary>
        ''' Example: a Py whose text is "P1" with stored progress text "50%" gives "P1 50%". Without
        ''' progress it gives "P1", and without a Py it gives the page's current Text.
        ''' </summary>
        Public ReadOnly Property MyText As String
            Get

                If _py IsNot Nothing Then

                    If _eprog IsNot Nothing Then
                        Return String.Format("{0} {1}", _py.ToString(), _eprog.ToString())
                    Else
                        Return String.Format("{0}", _py.ToString())
                    End If

                End If

                Return MyBase.Text
            End Get
        End Property

    End Class

End Class
End Namespace
