' A drop-down list control that lists the device parameters whose function matches a chosen
' function string, lets the user pick one, and passes values for that parameter to the source
' object behind it. Its state lives in a DevicePresentation created in the constructor. Settings,
' presented object and design mode are forwarded to that presentation, and its events are
' re-raised as this control's own. Presentation events drive the list through UpdatePresentation,
' LoadFromStream and SaveToStream. A selection change pushes the chosen source object and header
' back to the presented device collection.
Namespace DALDATOR.Devices.Forms

    <System.ComponentModel.ToolboxItem(True), System.Diagnostics.DebuggerDisplay("{ToString}"), System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.ComboBox))> Public Class DeviceParameterFunctionSelector
        Inherits System.Windows.Forms.ComboBox
        Implements Interfaces.IDeviceDesignModeProperty
        Implements Interfaces.IDevicePresentationTool
        Implements Interfaces.IDevicePresentationToolSettings(Of Settings.DevicePresentationSettings)

        ''' <summary>
        ''' Returns the instance itself typed as a plain Control; being overridable, a subclass can
        ''' return another control here.
        ''' </summary>
        Protected Overridable ReadOnly Property ToControl As System.Windows.Forms.Control
            <System.Diagnostics.DebuggerNonUserCode()>
            Get
                Return Me
            End Get
        End Property

        Private ReadOnly Property IDeviceDesignModeProperty_DesignMode As Boolean Implements Forms.Interfaces.IDeviceDesignModeProperty.DesignMode
            Get
                ' With no presentation attached, the string converts to False, so the control
                ' reports that it is not in design mode.
                If (Presentation Is Nothing) Then Return Boolean.FalseString
                Return Presentation(MyBase.DesignMode)
            End Get
        End Property

        Public Overridable ReadOnly Property DiscoverSettings As Forms.Settings.DevicePresentationSettings
            <System.Diagnostics.DebuggerNonUserCode()>
            Get
                ' Read-only view of the same object the Settings getter returns.
                Return Settings
            End Get
        End Property

        Public Overridable Property Settings As Forms.Settings.DevicePresentationSettings Implements Forms.Interfaces.IDevicePresentationToolSettings(Of Forms.Settings.DevicePresentationSettings).Settings
            <System.Diagnostics.DebuggerNonUserCode()>
            Get
                ' The getter yields Nothing both without a presentation and when ToolSettings is
                ' of another type, so callers must check for Nothing.
                If (Presentation Is Nothing) Then Return Nothing
                If Not (TypeOf (Presentation.ToolSettings) Is Settings.DevicePresentationSettings) Then Return Nothing
                Return Presentation.ToolSettings
            End Get
            Set(value As Settings.DevicePresentationSettings)
                ' Without a presentation the assigned value is dropped; assigning the same
                ' instance again raises no event.
                If (Presentation Is Nothing) Then Exit Property
                If (Presentation.ToolSettings Is value) Then Exit Property
                Presentation.ToolSettings = value
                RaisePresentationSettingsChanged()
            End Set
        End Property

        <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)>
        Public Overridable Property Presentation As DevicePresentation Implements Interfaces.IDevicePresentationTool.Presentation
            <System.Diagnostics.DebuggerNonUserCode()>
            Get
                Return _presentation
            End Get
            Set(value As DevicePresentation)
                ' The reference check stops a repeated assignment from raising events again.
                If (_presentation Is value) Then Exit Property
                _presentation = value
                ' The new presentation raises its own changed event before this control raises
                ' PresentationChanged; assigning Nothing still raises this control's event.
                If (_presentation IsNot Nothing) Then Presentation.RaisePresentationChanged()
                RaisePresentationChanged()
            End Set
        End Property

        ''' <summary>
        ''' Because the field is WithEvents, assigning a new presentation moves every Handles
        ''' binding below from the old instance to the new one.
        ''' </summary>
        Friend WithEvents _presentation As DevicePresentation

        ''' <summary>
        ''' Gets or sets observed Device.
        ''' </summary>
        ''' <value>The Device.</value>
        Public Overridable Property PresentedObject As Object Implements Interfaces.IDevicePresentationTool.PresentedObject
            <System.Diagnostics.DebuggerNonUserCode()>
            Get
                ' The presented object is held only by the presentation, never by this control.
                If (Presentation Is Nothing) Then Return Nothing
                Return Presentation.PresentedObject
            End Get
            Set(value As Object)
                ' The setter ignores values while Presentation is Nothing, which is why the
                ' constructor creates the presentation before assigning the object.
                If (Presentation Is Nothing) Then Exit Property
                If (Presentation.PresentedObject Is value) Then Exit Property
                Presentation.PresentedObject = value
                RaisePresentedObjectChanged()
            End Set
        End Property

        <System.ComponentModel.Browsable(False), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
        Public Shadows Property Visible As Boolean
            <System.Diagnostics.DebuggerNonUserCode()>
            Get
                ' Shadowed only to hide Visible from the designer and property grid; the get and
                ' set pass straight to the base control.
                Return MyBase.Visible
            End Get
            Set(value As Boolean)
                MyBase.Visible = value
            End Set
        End Property

        ''' <summary>
        ''' Behandelt die PresentationSourceRaise Ereignisse.
        ''' </summary>
        Protected Overridable Sub _presentation__sourceobjectraisingEvent(e As RaiseEventArgs) Handles _presentation.__sourceobjectraisingEvent
            ' Forwards the presentation's event with this control as the sender.
            RaiseEvent PresentationSourceObjectRaiseEvent(Me, e)
        End Sub

        ''' <summary>
        ''' Gets raised, as a Source passes their RaisingEventName.
        ''' </summary>
        Public Event PresentationSourceObjectRaiseEvent As Interfaces.IDevicePresentationTool.PresentationSourceObjectRaiseEventEventHandler Implements Interfaces.IDevicePresentationTool.PresentationSourceObjectRaiseEvent
        ''' <summary>
        ''' Raises PresentationChanged Event.
        ''' </summary>
        Public Overridable Sub RaisePresentationChanged()
            RaiseEvent PresentationChanged(Me, EventArgs.Empty)
        End Sub
        ''' <summary>
        ''' Gets raised, as the Presentation Property has changed.
        ''' </summary>
        Public Event PresentationChanged As Interfaces.IDevicePresentationTool.PresentationChangedEventHandler Implements Interfaces.IDevicePresentationTool.PresentationChanged

        ''' <summary>
        ''' Raises PresentedObjectChanged
        ''' </summary>
        Public Overridable Sub RaisePresentedObjectChanged()
            RaiseEvent PresentedObjectChanged(Me, EventArgs.Empty)
        End Sub
        ''' <summary>
        ''' Gets raised, as the PresentedObject Property has been changed.
        ''' </summary>
        Public Event PresentedObjectChanged As Interfaces.IDevicePresentationTool.PresentedObjectChangedEventHandler Implements Interfaces.IDevicePresentationTool.PresentedObjectChanged

        Private Sub _presentation_ToolSettingChanged(sender As Object, e As Forms.Settings.DevicePresentationSettingChangedEventArgs) Handles _presentation.ToolSettingChanged
            ' The presentation's setting change is re-raised with the same arguments, but with
            ' this control as the sender.
            RaisePresentationSettingChanged(e)
        End Sub
        ''' <summary>
        ''' Raises PresentationSettingChanged.
        ''' </summary>
        Public Overridable Sub RaisePresentationSettingChanged(e As Forms.Settings.DevicePresentationSettingChangedEventArgs)
            RaiseEvent PresentationSettingChanged(Me, e)
        End Sub
        ''' <summary>
        ''' Gets raised, as a PresentationSetting has changed.
        ''' </summary>
        Public Event PresentationSettingChanged As Interfaces.IDevicePresentationTool.PresentationSettingChangedEventHandler Implements Interfaces.IDevicePresentationTool.PresentationSettingChanged


        ''' <summary>
        ''' Raises PresentationSettingsChanged Event.
        ''' </summary>
        Public Overridable Sub RaisePresentationSettingsChanged()
            RaiseEvent PresentationSettingsChanged(Me, EventArgs.Empty)
        End Sub
        ''' <summary>
        ''' Gets raised, as the Setting Object has been changed.
        ''' </summary>
        Public Event PresentationSettingsChanged As Interfaces.IDevicePresentationTool.PresentationSettingsChangedEventHandler Implements Interfaces.IDevicePresentationTool.PresentationSettingsChanged

        Public Overrides Function ToString() As String
            ' Used by DebuggerDisplay, so the debugger shows the control's Name.
            Return String.Format("{0}", Name)
        End Function

        ''' <summary>
        ''' Instanziert new.
        ''' </summary>
        Public Sub New()
            ' Chains to the main constructor with no presented object.
            MyClass.New(Nothing)
        End Sub
        ''' <summary>
        ''' Instanziert new.
        ''' </summary>
        ''' <param name="presentedobj">Device. (Optional)</param>
        Public Sub New(ByVal presentedobj As Object)
            MyBase.New
            ' The presentation has to exist first, because the PresentedObject and Settings
            ' setters exit while it is Nothing.
            Presentation = New DevicePresentationEx(Me)
            Me.PresentedObject = presentedobj
            ' DropDownList restricts the user to the listed items, with no free text.
            Me.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            ' The default function filter; assigning it raises PresentedObjectChanged but does not
            ' rebuild the list.
            Me.PresentedFunction = "DO"
        End Sub

        Private Sub _presentation_SetVisible(ByRef value As String, e As EventArgs) Handles _presentation.SetVisible
            ' Answers the presentation's visibility query; the Boolean is stored into the ByRef
            ' String in its text form.
            value = IsVisible
        End Sub
        Public Overridable ReadOnly Property IsVisible As Boolean
            Get
                ' The control counts as visible only while a presented object is assigned.
                If (PresentedObject Is Nothing) Then Return False
                Return True
            End Get
        End Property

        Private Sub _presentation_SourceObjectRaisingEvent(e As RaiseEventArgs) Handles _presentation.SourceObjectRaisingEvent
            ' Every event is ignored while the presentation is in design mode.
            If (Presentation.DesignMode) Then Exit Sub
            Select Case e.EventName
                Case Enums.EventName.PresentationResume
                    ' On resume the list is rebuilt first and stored state is loaded after it; the
                    ' payload must be a FileStreamLoadEventArgs, or CType throws.
                    UpdatePresentation()
                    LoadFromStream(CType(e.e, FileStreamLoadEventArgs))
                Case Enums.EventName.FileStream_StreamSave
                    SaveToStream(CType(e.e, FileStreamSaveEventArgs))
                Case Enums.EventName.FileStream_StreamLoad
                    LoadFromStream(CType(e.e, FileStreamLoadEventArgs))
                Case Else
                    ' Any other event counts only if the presentation's helper accepts it for the
                    ' presented object; otherwise it is ignored.
                    If Not (Presentation.Helper_eValidForPresentedDeviceCollection(PresentedObject, e)) Then Exit Select
                    Select Case e.EventName
                        Case Enums.EventName.ReadSingleRuntimeDispose,
                             Enums.EventName.ReadSignleResourceDispose
                            ' A dispose event only requests a rebuild; UpdatePresentation still
                            ' skips it unless the object or function has changed.
                            UpdatePresentation()
                        Case Enums.EventName.collectionInitializing
                        ' Collection initialization is matched so that it takes no action.
                        Case Enums.EventName.collectionCleared
                            ' After a clear the object and function are unchanged, so the flag is
                            ' set to force UpdatePresentation to rebuild anyway.
                            __update_required = True
                            UpdatePresentation()
                        Case Else

                    End Select
            End Select
        End Sub


        ''' <summary>
        ''' Schreibt die Boolean Value.
        ''' </summary>
        Public Overridable Sub WriteValue(value As Boolean)
            ' True is sent as "1" and False as "0" through the String overload.
            Select Case value
                Case True
                    WriteValue("1")
                Case False
                    WriteValue("0")
            End Select
        End Sub
        ''' <summary>
        ''' Shadow Pool:
        ''' </summary>
        Private __write_value As String
        ''' <summary>
        ''' Shadow Pool:
        ''' </summary>
        Private __updatewrite_required As Boolean
        ''' <summary>
        ''' Schreibt die String Value.
        ''' </summary>
        Public Overridable Sub WriteValue(value As String)
            ' Nothing is passed on unless a parameter header and its source object are both
            ' selected.
            If (SelectedSourceObject Is Nothing) Then Exit Sub
            If (SelectedParameterHeader Is Nothing) Then Exit Sub
            ' A value is passed on only if it differs from the last one or a selection change set
            ' the flag. Writing "1" twice passes it once. Writing "1", changing the selection,
            ' then writing "1" again passes it twice.
            If (__updatewrite_required OrElse __write_value <> value) Then
                __write_value = value
                __updatewrite_required = False
                ' The value goes to QueueWriteParameter keyed by the header's ShortName.
                SelectedSourceObject.QueueWriteParameter(SelectedParameterHeader.ShortName,
                                                         value)
                Exit Sub
            End If
        End Sub

        ''' <summary>
        ''' Presented object and function recorded at the last successful rebuild;
        ''' UpdatePresentation compares against them to skip needless rebuilds.
        ''' </summary>
        Private __presented__obj As Object
        Private __presented__fnc As String
        ''' <summary>
        ''' Forces the next UpdatePresentation to rebuild even when the object and function are
        ''' unchanged.
        ''' </summary>
        Private __update_required As Boolean
        ''' <summary>
        ''' Re-entrancy guard for UpdatePresentation, also read by OnSelectedIndexChanged so
        ''' selection changes made during a rebuild have no side effects.
        ''' </summary>
        Private __updatepresentation_busy As Boolean
        Private __disabled As Boolean


        Public Overridable Sub UpdatePresentation()
            ' A nested call, for example one raised while the items are cleared, returns at once.
            If (__updatepresentation_busy) Then Exit Sub
            If (InvokeRequired) Then
                ' Calls from other threads re-run this method synchronously on the control's
                ' thread.
                Invoke(New System.Threading.ThreadStart(AddressOf UpdatePresentation))
                Exit Sub
            End If
            Try
                __updatepresentation_busy = True
                ' Rebuilding is skipped for the same object reference, the same function string
                ' and no forced update; Exit Sub inside Try still runs Finally, so the busy flag
                ' is cleared.
                If (__presented__obj Is PresentedObject) AndAlso
                                   (__presented__fnc = PresentedFunction) AndAlso
                                   (__update_required = False) Then Exit Sub
                __update_required = False

                ' The current header is captured before the items are cleared, so it can be
                ' reselected afterwards.
                Dim _cur As ParameterData = SelectedParameterHeader
                ' The shared ToStringCommand is set while the list is filled and measured, and
                ' reset after the loop.
                ParameterHeader.ToStringCommand = "PresentingParameterFunction"
                Items.Clear()
                For Each item As ParameterData In AllSupportedParameters
                    If item.Function = PresentedFunction Then
                        ' On the first match a leading non-parameter entry is inserted, so index 0
                        ' is never a parameter once any parameter matches.
                        If (Items.Count = 0) Then Items.Add(String.Format("", PresentedFunction))
                        Items.Add(item)
                        Using _g As System.Drawing.Graphics = Me.CreateGraphics
                            ' The width is recomputed for each matching item, so the last one sets
                            ' it; text measuring 120 pixels gives 180.
                            DropDownWidth = CInt(_g.MeasureString(item.ToString, Me.Font).Width * 1.5)
                        End Using
                    End If
                Next
                ParameterHeader.ToStringCommand = ""
                ' With no match the list shows "?" plus the function, for example "?DO", and the
                ' control is disabled.
                If (Items.Count = 0) Then
                    Items.Add(String.Format("?{0}", PresentedFunction))
                    Me.Enabled = False
                Else
                    Me.Enabled = True
                End If

                ' Without an earlier selection, index 0 is chosen. Otherwise the earlier header is
                ' reselected through SelectedItem, which finds it only if the same object is still
                ' listed.
                If (_cur Is Nothing) Then
                    If (Items.Count > 0) Then
                        SelectedIndex = 0
                    End If
                Else
                    SelectedItem = _cur
                End If

                ' The record is updated only after a rebuild succeeds; after an exception the next
                ' call rebuilds again.
                __presented__obj = PresentedObject
                __presented__fnc = PresentedFunction
            Catch ex As Exception
                ' Exceptions go to the presentation's handler and are not rethrown.
                Presentation.HandleException(ex)
            Finally
                __updatepresentation_busy = False
            End Try
        End Sub

        Protected Overrides Sub OnSelectedItemChanged(e As EventArgs)
            MyBase.OnSelectedItemChanged(e)
        End Sub

        ''' <summary>
        ''' Liefert das Array aller unterstützten Parameter.
        ''' </summary>
        Public Overridable ReadOnly Property AllSupportedParameters As ParameterHeader()
            Get
                ' The source is chosen in order: presented device collection, then device
                ' collection, then the single presented source object. With none of them the array
                ' is empty and no parameter is listed.
                If (Presentation Is Nothing) Then Return {}
                If (Presentation.PresentedDeviceCollection IsNot Nothing) Then Return Presentation.PresentedDeviceCollection.AllSupportedParameters
                If (Presentation.DeviceCollection IsNot Nothing) Then Return Presentation.DeviceCollection.AllSupportedParameters
                If (Presentation.PresentedSourceObject IsNot Nothing) Then Return Presentation.PresentedSourceObject.SupportedParameters
                Return {}
            End Get
        End Property


        Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
            ' Changes during a rebuild, without a presentation, or during a file load are dropped
            ' entirely, including the base call that raises SelectedIndexChanged.
            If (__updatepresentation_busy) Then Exit Sub
            If (Presentation Is Nothing) Then Exit Sub
            If (Presentation.LoadFromFileRunning) Then Exit Sub

            ' Makes the next WriteValue pass its value on even if it equals the last value
            ' written, since the target parameter may now differ.
            __updatewrite_required = True
            MyBase.OnSelectedIndexChanged(e)
            Try
                ' If the presentation has no presented device collection, the exception is routed
                ' to HandleException like any other.
                Presentation.PresentedDeviceCollection.SelectedSourceObject = SelectedSourceObject
                Presentation.PresentedDeviceCollection.SelectedParameterHeader = SelectedParameterHeader
            Catch ex As Exception
                Presentation.HandleException(ex)
            End Try
        End Sub

        Public Overridable ReadOnly Property SelectedSourceObject As Py
            <System.Diagnostics.DebuggerNonUserCode()>
            Get
                ' Nothing while the selection is a placeholder entry rather than a parameter
                ' header.
                If (SelectedParameterHeader Is Nothing) Then Return Nothing
                ' The source object is read from the selected header through a cast.
                Return CType(SelectedParameterHeader, SourceObjectEventArgs).SourceObject
            End Get
        End Property
        Public Overridable ReadOnly Property SelectedParameterHeader As ParameterHeader
            <System.Diagnostics.DebuggerNonUserCode()>
            Get
                ' Placeholder entries are strings, so they fail this test and give Nothing.
                If (TypeOf (SelectedItem) Is ParameterHeader) Then Return CType(SelectedItem, ParameterHeader)
                Return Nothing
            End Get
        End Property

        Private _presentedfunction As String
        Public Overridable Property PresentedFunction As String
            Get
                Return _presentedfunction
            End Get
            Set(value As String)
                ' Changing the function raises PresentedObjectChanged; the list changes only at
                ' the next UpdatePresentation, which sees the function differ from its record.
                If (_presentedfunction = value) Then Exit Property
                _presentedfunction = value
                RaisePresentedObjectChanged()
            End Set
        End Property

        Private Sub DeviceParameterFunctionSelector_ControlAdded(sender As Object, e As ControlEventArgs) Handles Me.ControlAdded

        End Sub

        ''' <summary>
        ''' Xxx - Lädt einen Status aus dem FileStream.
        ''' </summary>
        Public Overridable Sub LoadFromStream(e As FileStreamLoadEventArgs)
            If (InvokeRequired) Then
                ' Re-invokes on the control's thread, passing the arguments in an array.
                Invoke(New System.Threading.WaitCallback(AddressOf LoadFromStream), New Object() {e})
                Exit Sub
            End If
            ' Restored before the index, and the list is rebuilt, so the index applies to the list
            ' built for the restored function.
            PresentedFunction = e.Load(String.Format("{0}_PresentedFunction", Presentation.ToolSettings.StreamingKey), PresentedFunction)
            UpdatePresentation()
            ' The stored index is read with the current index as the default.
            Dim _idx As Integer = CInt(e.Load(String.Format("{0}_selectedindex", Presentation.ToolSettings.StreamingKey), SelectedIndex))
            ' -1 or an index within the rebuilt list is applied; a stored 5 with only 3 items is
            ' ignored, leaving the selection made by the rebuild.
            If (_idx = -1) OrElse (_idx < Items.Count) Then SelectedIndex = _idx
        End Sub
        ''' <summary>
        ''' Xxx - Sichert die Parameter in einem Stream.
        ''' </summary>
        Public Overridable Sub SaveToStream(e As FileStreamSaveEventArgs)
            If (InvokeRequired) Then
                ' Re-invokes on the control's thread, passing the arguments in an array.
                Invoke(New System.Threading.WaitCallback(AddressOf SaveToStream), New Object() {e})
                Exit Sub
            End If
            ' Keys are the StreamingKey plus a suffix and must match those read in LoadFromStream.
            ' The index is saved first here, but the function is restored first when loading.
            e.Save(String.Format("{0}_selectedindex", Presentation.ToolSettings.StreamingKey), SelectedIndex)
            e.Save(String.Format("{0}_PresentedFunction", Presentation.ToolSettings.StreamingKey), PresentedFunction)
        End Sub

    End Class

End Namespace
