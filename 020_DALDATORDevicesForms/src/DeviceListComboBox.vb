' A drop-down list that mirrors a device collection held by a DevicePresentation: it lists the
' collection itself, then each device followed by its sensors, and writes the user's choice back
' into the collection's selection state. Events from presented source objects are moved to the UI
' thread, filtered against a fixed set of names, and then used to rebuild, clear or reselect the
' list. While the list changes, the SelectedIndexChanged handler is detached, so these
' programmatic updates are not written back as user selections. Presentation and settings changes
' are passed on as this control's own events.
Imports System.ComponentModel
Imports System.Threading
Imports DALDATOR.Devices.Forms.Settings
Namespace DALDATOR.Devices.Forms

    <DebuggerDisplay("{ToString}")>
    <ToolboxBitmap(GetType(ComboBox))>
    Partial Public Class DeviceListComboBox
        Inherits ComboBox
        Implements Interfaces.IDeviceDesignModeProperty, Interfaces.IDevicePresentationTool,
        Interfaces.IDevicePresentationToolSettings(Of DevicePresentationSettings)

#Region " fields and overrides "


        ''' <summary>
        ''' Padding in pixels shared by measuring and drawing: an item is widened by it once and
        ''' heightened by it twice, and text is drawn half of it in and one full step down. Example:
        ''' text measuring 50x13 gives a 52x17 item, with the text drawn at X+1, Y+2.
        ''' </summary>
        Private _yof As Integer = 2
        ''' <summary>
        ''' WithEvents lets the Handles clauses below attach to whatever presentation is assigned,
        ''' and they move with it when the Presentation property is set.
        ''' </summary>
        Friend WithEvents _presentation As DevicePresentation

        Public Overrides Function ToString() As String
            Return MyBase.Name
        End Function

        ''' <summary>
        ''' DropDownList stops free typing, and OwnerDrawVariable makes MeasureItem run for each
        ''' item. The presentation is assigned through the property, so both changed notifications
        ''' fire.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.DropDownStyle = ComboBoxStyle.DropDownList
            Me.DrawMode = Windows.Forms.DrawMode.OwnerDrawVariable
            DropDownHeight = 500
            Presentation = New DevicePresentation(Me)
            AddHandler DrawItem, AddressOf DeviceListComboBox_DrawItem
        End Sub

#End Region

#Region " Private handlers "

        ''' <summary>
        ''' Source objects may raise events on any thread, so the call re-enters itself
        ''' synchronously on the UI thread before it touches Items.
        ''' </summary>
        Private Sub _presentation_SourceObjectRaisingEvent(e As RaiseEventArgs) Handles _presentation.SourceObjectRaisingEvent
            If InvokeRequired Then
                Me.Invoke(New WaitCallback(AddressOf _presentation_SourceObjectRaisingEvent), e)
            Else
                ' This Select only filters: any event name not listed leaves the method before
                ' anything, DropDownWidth included, is touched.
                Select Case e.EventName
                    Case Enums.EventName.DeviceNameChanged,
                         Enums.EventName.RecognizeChanged,
                         Enums.EventName.SelectedChanged,
                         Enums.EventName.SourceChanged,
                         Enums.EventName.SourceLinkStateChanged,
                         Enums.EventName.ParameterValueChanged,
                         Enums.EventName.DevicesChanged,
                         Enums.EventName.DevicesClear,
                         Enums.EventName.DeviceClear,
                         Enums.EventName.SensorRemoved,
                         Enums.EventName.DeviceUnlinked,
                         Enums.EventName.DiscoverFound,
                         Enums.EventName.ActiveChanged,
                         Enums.EventName.RemoveAllCompleted,
                         Enums.EventName.DeviceAdded,
                         Enums.EventName.DeviceRemoved,
                         Enums.EventName.RefreshDevice,
                         Enums.EventName.UpdatePresentation,
                         Enums.EventName.PropertyChanged,
                         Enums.EventName.ClearSelected,
                         Enums.EventName.ClearSourceLink,
                         Enums.EventName.ClearProjectSourceLink,
                         Enums.EventName.BackupFinished,
                         Enums.EventName.ReconnectFinished,
                         Enums.EventName.SourceModeChanged

                    Case Else
                        Exit Sub
                End Select
                Me.DropDownWidth = Width

                ' Detached so that Items.Clear and the SelectedItem assignments below do not run
                ' the selection handler, which would otherwise rewrite the collection's Selected
                ' flag and selected source object.
                RemoveHandler SelectedIndexChanged, AddressOf DeviceListComboBox_SelectedIndexChanged
                Select Case e.EventName
                    Case Enums.EventName.DevicesChanged, Enums.EventName.DeviceNameChanged, Enums.EventName.RecognizeChanged,
                            Enums.EventName.DevicesClear, Enums.EventName.DeviceClear, Enums.EventName.SensorRemoved,
                            Enums.EventName.DeviceUnlinked, Enums.EventName.ActiveChanged,
                            Enums.EventName.RemoveAllCompleted, Enums.EventName.DeviceAdded, Enums.EventName.DeviceRemoved,
                            Enums.EventName.RefreshDevice, Enums.EventName.UpdatePresentation, Enums.EventName.PropertyChanged,
                            Enums.EventName.ClearSelected

                        ' Only a presented device collection is rebuilt; for anything else the
                        ' list is left as it is.
                        If _presentation.PresentedObjectIsDeviceCollection Then

                            Items.Clear()

                            ' Order is the collection entry (added by AddPyItem while Items is
                            ' empty), then each device immediately followed by its sensors;
                            ' disposed or disposing devices and sensors are skipped.
                            For Each dv In _presentation.PresentedDeviceCollection.Devices


                                If dv.IsDisposing OrElse dv.IsDisposed Then Continue For

                                AddPyItem(dv)

                                For Each sn In dv.Sensors

                                    If sn.IsDisposing OrElse sn.IsDisposed Then Continue For

                                    AddPyItem(sn)

                                Next
                            Next
                            ' AddPyItem leaves the last added item selected, so the selection is
                            ' reset here to the presentation's source object.
                            Me.SelectedItem = Me.Presentation.PresentedSourceObject
                        End If

                    Case Enums.EventName.ParameterValueChanged

                        Select Case CType(e.e, ParameterValueChangedEventArgs).ParameterName

                            ' Only a label or device-name change alters the text that items show
                            ' through ToString, so only these need a repaint.
                            Case "label", "devname"

                                ' Invoke needs a window handle, so the repaint is skipped before
                                ' the handle exists.
                                If IsHandleCreated Then
                                    Me.Invoke(New ThreadStart(AddressOf Me.Invalidate))
                                End If

                        End Select


                    Case Enums.EventName.ClearSourceLink
                        Items.Clear()
                        ' The list is replaced by a single placeholder entry, which is then
                        ' selected.
                        Items.Add("FILE ...")
                        SelectedIndex = 0

                    Case Enums.EventName.ClearProjectSourceLink
                        Items.Clear()

                    Case Enums.EventName.BackupFinished, Enums.EventName.ReconnectFinished


                        If _presentation.PresentedObjectIsDeviceCollection Then
                            ' The list is refilled only when it is empty or holds just the
                            ' placeholder, detected through Text, the shown text of the selected
                            ' entry. Unlike the full rebuild above, this one does not skip
                            ' disposed devices or sensors.
                            If Items.Count = 0 OrElse (Items.Count = 1 AndAlso Text = "FILE ...") Then
                                Items.Clear()
                                For Each dv In _presentation.PresentedDeviceCollection.Devices
                                    AddPyItem(dv)

                                    For Each sn In dv.Sensors
                                        AddPyItem(sn)

                                    Next
                                Next
                            End If


                            ' The collection's own selected source object decides the final
                            ' selection after a backup or reconnect.
                            SelectedItem = _presentation.PresentedDeviceCollection.SelectedSourceObject(False)
                        End If


                    Case Enums.EventName.DiscoverFound
                        ' A newly discovered object is appended if absent and becomes the
                        ' selection.
                        AddPyItem(CType(e.e, DiscoverFoundEventArgs).SourceObject)



                    Case Enums.EventName.SourceModeChanged
                        ' Unlike the other branches, this one reads PresentedDeviceCollection
                        ' without first checking that a collection is presented.
                        SelectedItem = _presentation.PresentedDeviceCollection.SelectedSourceObject(False)

                End Select

                ' Reattached on every accepted event, whichever branch ran.
                AddHandler SelectedIndexChanged, AddressOf DeviceListComboBox_SelectedIndexChanged
            End If
        End Sub



        ''' <summary>
        ''' While the list is empty and a collection is presented, the collection object is put
        ''' first, so the whole collection can be chosen. Items already in the list are not added
        ''' again, but py is selected either way.
        ''' </summary>
        Private Sub AddPyItem(ByVal py As Py)

            If Items.Count = 0 AndAlso Presentation.PresentedObjectIsDeviceCollection Then
                Items.Add(PresentedObject)
            End If
            If Not Items.Contains(py) Then
                Items.Add(py)
            End If
            SelectedItem = py

        End Sub

#End Region

#Region " Methods "

        ''' <summary>
        ''' Size is the item's ToString text measured in the control font, plus the padding from
        ''' _yof.
        ''' </summary>
        Private Sub DeviceListComboBox_MeasureItem(sender As Object, e As MeasureItemEventArgs) Handles Me.MeasureItem
            e.ItemWidth = e.Graphics.MeasureString(Items(e.Index).ToString, Me.Font).Width
            e.ItemHeight = e.Graphics.MeasureString(Items(e.Index).ToString, Me.Font).Height
            e.ItemWidth += _yof
            e.ItemHeight += _yof * 2
        End Sub

        ''' <summary>
        ''' An index of -1 means there is no item to draw, so only the background and focus
        ''' rectangle are painted.
        ''' </summary>
        Private Sub DeviceListComboBox_DrawItem(sender As Object, e As DrawItemEventArgs)
            e.DrawBackground()
            If e.Index >= 0 Then
                Using br As New SolidBrush(e.ForeColor)
                    e.Graphics.DrawString(Items(e.Index).ToString, e.Font, br, e.Bounds.X + _yof \ 2, e.Bounds.Y + _yof)
                End Using
            End If
            e.DrawFocusRectangle()
        End Sub

        ''' <summary>
        ''' Choosing a device or sensor clears the collection's Selected flag and makes that object
        ''' its selected source. Choosing the collection entry sets the flag instead. The "FILE ..."
        ''' string matches neither type and changes nothing.
        ''' </summary>
        Private Sub DeviceListComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Me.SelectedIndexChanged

            If _presentation.PresentedObjectIsDeviceCollection Then

                If TypeOf SelectedItem Is Py Then
                    Me.Presentation.PresentedDeviceCollection.Selected = False
                    _presentation.PresentedDeviceCollection.SelectedSourceObject(False) = CType(SelectedItem, Py)
                ElseIf TypeOf SelectedItem Is DeviceCollection Then
                    Me.Presentation.PresentedDeviceCollection.Selected = True
                End If


            End If


        End Sub


#End Region

#Region " IDeviceBrowserTool and overrides "

        Protected Overridable ReadOnly Property ToControl() As System.Windows.Forms.Control
            Get
                Return Me
            End Get
        End Property

        Private ReadOnly Property DesignMode2() As Boolean Implements Interfaces.IDeviceDesignModeProperty.DesignMode
            Get
                ' Returning Nothing from a Boolean property yields False when there is no
                ' presentation; otherwise the control's own DesignMode is handed to the
                ' presentation and its answer returned.
                If Presentation Is Nothing Then Return Nothing
                Return Me.Presentation(Me.DesignMode)
            End Get
        End Property

        ''' <summary>
        ''' Returns the same object as Settings.
        ''' </summary>
        Public Overridable ReadOnly Property DiscoverSettings As DevicePresentationSettings
            Get
                Return Settings
            End Get
        End Property

        ''' <summary>
        ''' The getter gives Nothing when there is no presentation or when its ToolSettings is not a
        ''' DevicePresentationSettings. The setter does nothing without a presentation and raises
        ''' PresentationSettingsChanged only when the reference actually changes.
        ''' </summary>
        Public Overridable Property Settings() As DevicePresentationSettings Implements Interfaces.IDevicePresentationToolSettings(Of DevicePresentationSettings).Settings


            Get
                If Me.Presentation Is Nothing Then
                    Return Nothing
                Else
                    If TypeOf Me.Presentation.ToolSettings Is DevicePresentationSettings Then
                        Return Me.Presentation.ToolSettings
                    Else
                        Return Nothing
                    End If
                End If
            End Get
            Set(ByVal value As DevicePresentationSettings)
                If Me.Presentation Is Nothing Then Exit Property
                If Not Me.Presentation.ToolSettings Is value Then
                    Me.Presentation.ToolSettings = value
                    RaisePresentationSettingsChanged()
                End If
            End Set
        End Property

        ''' <summary>
        ''' Nothing happens if the same instance is assigned again. Otherwise the new presentation
        ''' raises its own changed notification first, then this control raises PresentationChanged;
        ''' assigning Nothing raises only the latter.
        ''' </summary>
        <Browsable(False)>
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Overridable Property Presentation() As DevicePresentation Implements Interfaces.IDevicePresentationTool.Presentation
            Get
                Return _presentation
            End Get
            Set(ByVal value As DevicePresentation)
                If _presentation IsNot value Then
                    _presentation = value
                    If _presentation IsNot Nothing Then
                        Presentation.RaisePresentationChanged()
                    End If
                    RaisePresentationChanged()
                End If
            End Set
        End Property

        ''' <summary>
        ''' Forwards to the presentation. The setter does nothing without a presentation or for the
        ''' same reference, and it does not refill the list itself.
        ''' </summary>
        Public Overridable Property PresentedObject() As Object Implements Interfaces.IDevicePresentationTool.PresentedObject
            Get
                If Presentation IsNot Nothing Then
                    Return Presentation.PresentedObject
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal value As Object)
                If Presentation IsNot Nothing AndAlso Presentation.PresentedObject IsNot value Then
                    Presentation.PresentedObject = value
                    RaisePresentedObjectChanged()
                End If
            End Set
        End Property

        ''' <summary>
        ''' Shadowed only to hide Visible from the property grid, editor and designer serialization;
        ''' behaviour is the base control's.
        ''' </summary>
        <Browsable(False)>
        <EditorBrowsable(EditorBrowsableState.Never)>
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Shadows Property Visible() As Boolean
            Get
                Return MyBase.Visible
            End Get
            Set(ByVal value As Boolean)
                MyBase.Visible = value
            End Set
        End Property

        ''' <summary>
        ''' Separate from the list-updating handler: every event of this kind is passed on
        ''' unfiltered, with this control as the sender.
        ''' </summary>
        Protected Overridable Sub _presentation__sourceobjectraisingEvent(e As RaiseEventArgs) Handles _presentation.__sourceobjectraisingEvent
            RaiseEvent PresentationSourceObjectRaiseEvent(Me, e)
        End Sub

        Public Event PresentationSourceObjectRaiseEvent As Interfaces.IDevicePresentationTool.PresentationSourceObjectRaiseEventEventHandler Implements Interfaces.IDevicePresentationTool.PresentationSourceObjectRaiseEvent

        Public Overridable Sub RaisePresentationChanged()
            RaiseEvent PresentationChanged(Me, EventArgs.Empty)
        End Sub

        Public Event PresentationChanged As Interfaces.IDevicePresentationTool.PresentationChangedEventHandler Implements Interfaces.IDevicePresentationTool.PresentationChanged

        Public Overridable Sub RaisePresentedObjectChanged()
            RaiseEvent PresentedObjectChanged(Me, EventArgs.Empty)
        End Sub

        Public Event PresentedObjectChanged As Interfaces.IDevicePresentationTool.PresentedObjectChangedEventHandler Implements Interfaces.IDevicePresentationTool.PresentedObjectChanged

        ''' <summary>
        ''' Passes each single-setting change from the presentation on to this control's
        ''' subscribers, with the same event arguments.
        ''' </summary>
        Private Sub _presentation_ToolSettingChanged(sender As Object, e As DevicePresentationSettingChangedEventArgs) Handles _presentation.ToolSettingChanged
            RaisePresentationSettingChanged(e)
        End Sub

        Public Overridable Sub RaisePresentationSettingChanged(e As DevicePresentationSettingChangedEventArgs)
            RaiseEvent PresentationSettingChanged(Me, e)
        End Sub

        Public Event PresentationSettingChanged As Interfaces.IDevicePresentationTool.PresentationSettingChangedEventHandler Implements Interfaces.IDevicePresentationTool.PresentationSettingChanged

        Public Overridable Sub RaisePresentationSettingsChanged()
            RaiseEvent PresentationSettingsChanged(Me, EventArgs.Empty)
        End Sub

        Public Event PresentationSettingsChanged As Interfaces.IDevicePresentationTool.PresentationSettingsChangedEventHandler Implements Interfaces.IDevicePresentationTool.PresentationSettingsChanged

#End Region

    End Class

End Namespace
