' A checkbox control tied to a DevicePresentation object. It re-raises the presentation's events
' as its own, runs a subclass-defined action each time the checked state changes, and enables or
' hides itself when the presentation asks. All constructors end in the (py, settings) constructor,
' which creates the presentation, sets it to toggle Enabled, and sets the hand cursor. Settings
' and PresentedObject are kept on the presentation, not on the control, so they read as Nothing
' while there is no presentation. The concrete subclass stores its checked state as a show-dialog
' setting and copies it to every DevicePyrTaskButton under the top-level control, resyncing on the
' RestoreView and VcopmdChangeMode source events.
Imports System.ComponentModel
Imports DALDATOR.Framework.Core.Events
Imports System.Windows.Forms
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core
Imports DALDATOR.Devices
Imports System.Drawing.Design
Imports DALDATOR.Devices.Forms.Interfaces
Imports DALDATOR.Devices.Forms.Enums
Imports DALDATOR.Devices.Forms.Settings
Imports System.Drawing
Imports System.Threading

Namespace DALDATOR.Devices.Forms

	''' <summary>
	''' CheckBox.
	''' </summary>
	''' <remarks></remarks>
	<ToolboxBitmap(GetType(CheckBox))> _
    Partial Public MustInherit Class DeviceCheckBox(Of Tsettings)
        Inherits CheckBox
        Implements IDeviceDesignModeProperty, IDevicePresentationTool, IDevicePresentationToolSettings(Of Tsettings)


        ''' <summary>
        ''' Returns the control itself; being Overridable, a derived class may return another
        ''' control.
        ''' </summary>
        Protected Overridable ReadOnly Property ToControl() As Control
            Get
                Return Me
            End Get
        End Property

        Private ReadOnly Property IDeviceDesignModeProperty_DesignMode() As Boolean Implements IDeviceDesignModeProperty.DesignMode
            Get
                ' Passes the control's own DesignMode to the presentation's default indexed member
                ' and returns that result.
                Return Presentation(Me.DesignMode)
            End Get
        End Property

        Public Overridable ReadOnly Property DiscoverSettings() As DevicePresentationSettings
            Get
                ' Views the generic settings as the base DevicePresentationSettings; DirectCast
                ' through Object throws InvalidCastException when the stored object is not of that
                ' type, and a Nothing value passes through as Nothing.
                Return DirectCast(CObj(Settings), DevicePresentationSettings)
            End Get
        End Property

        Public Overridable Property Settings() As Tsettings Implements IDevicePresentationToolSettings(Of Tsettings).Settings
            Get
                ' Settings are stored on the presentation, so without one the getter returns the
                ' default of Tsettings.
                If Presentation Is Nothing Then
                    Return Nothing
                End If

                Return CType(CObj(Presentation.ToolSettings), Tsettings)
            End Get
            Set(value As Tsettings)
                ' Reference-equality guard: assigning the same settings object, or assigning while
                ' there is no presentation, does nothing and raises no event, so
                ' PresentationSettingsChanged fires only on a real replacement.
                If Presentation Is Nothing OrElse Presentation.ToolSettings Is CObj(value) Then
                    Exit Property
                End If

                Presentation.ToolSettings = DirectCast(CObj(value), DevicePresentationSettings)
                RaisePresentationSettingsChanged()
            End Set
        End Property
#Region "IDevicePresentationTool"

        ''' <summary>
        ''' Hidden from the property grid and from designer serialization; the constructor creates
        ''' the presentation in code.
        ''' </summary>
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Overridable Property Presentation() As DevicePresentation Implements IDevicePresentationTool.Presentation
            Get
                Return _presentation
            End Get
            Set(value As DevicePresentation)
                ' Only a different reference does anything: the new presentation raises its own
                ' change first, then the control raises PresentationChanged, which also happens
                ' when the new value is Nothing.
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
        ''' WithEvents field: assigning it through Presentation moves the Handles subscriptions
        ''' below (source-object event, ToolSettingChanged, SetVisible) to the new instance.
        ''' </summary>
        Friend WithEvents _presentation As DevicePresentation

        Public Overridable Property PresentedObject() As Object Implements IDevicePresentationTool.PresentedObject

            Get
                If Presentation IsNot Nothing Then
                    Return Presentation.PresentedObject
                End If

                Return Nothing
            End Get
            Set(value As Object)
                ' Same guard as in Settings: with no presentation, or with the same object,
                ' nothing changes and no event is raised.
                If Presentation Is Nothing OrElse Presentation.PresentedObject Is value Then
                    Exit Property
                End If

                Presentation.PresentedObject = value

                RaisePresentedObjectChanged()
            End Set
        End Property
        ''' <summary>
        ''' Shadows the base Visible only to hide it from the designer, property grid and editor
        ''' lists; reads and writes still go straight to the base control.
        ''' </summary>
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), EditorBrowsableAttribute(EditorBrowsableState.Never)> _
        Public Shadows Property Visible() As Boolean
            Get
                Return MyBase.Visible
            End Get
            Set(value As Boolean)
                MyBase.Visible = value
            End Set
        End Property
        ''' <summary>
        ''' Re-raises the presentation's source-object event with this control as sender, so
        ''' handlers can subscribe on the control itself; DevicePyrShowDialogCheckBox uses this to
        ''' resync.
        ''' </summary>
        Protected Overridable Sub _presentation__sourceobjectraisingEvent(ByVal e As RaiseEventArgs) Handles _presentation.__sourceobjectraisingEvent
            RaiseEvent PresentationSourceObjectRaiseEvent(Me, e)
        End Sub

        ''' <summary>
        ''' Отчуждение обработки Raiser'a
        ''' </summary>
        ''' <remarks></remarks>
        Public Event PresentationSourceObjectRaiseEvent(ByVal sender As Object, ByVal e As RaiseEventArgs) Implements IDevicePresentationTool.PresentationSourceObjectRaiseEvent

        Public Overridable Sub RaisePresentationChanged()
            RaiseEvent PresentationChanged(Me, EventArgs.Empty)
        End Sub

        Public Event PresentationChanged(ByVal sender As Object, ByVal e As EventArgs) Implements IDevicePresentationTool.PresentationChanged

        Public Overridable Sub RaisePresentedObjectChanged()
            RaiseEvent PresentedObjectChanged(Me, EventArgs.Empty)
        End Sub

        Public Event PresentedObjectChanged(ByVal sender As Object, ByVal e As EventArgs) Implements IDevicePresentationTool.PresentedObjectChanged

        ''' <summary>
        ''' Relays a change to a single setting; replacing the whole settings object is reported
        ''' separately through PresentationSettingsChanged.
        ''' </summary>
        Private Sub _presentation_ToolSettingChanged(sender As Object, e As DevicePresentationSettingChangedEventArgs) Handles _presentation.ToolSettingChanged
            RaisePresentationSettingChanged(e)
        End Sub

        Public Overridable Sub RaisePresentationSettingChanged(e As DevicePresentationSettingChangedEventArgs)
            RaiseEvent PresentationSettingChanged(Me, e)
        End Sub

        Public Event PresentationSettingChanged(sender As Object, e As DevicePresentationSettingChangedEventArgs) Implements IDevicePresentationTool.PresentationSettingChanged


        Public Overridable Sub RaisePresentationSettingsChanged()
            RaiseEvent PresentationSettingsChanged(Me, EventArgs.Empty)
        End Sub

        Public Event PresentationSettingsChanged(sender As Object, e As EventArgs) Implements IDevicePresentationTool.PresentationSettingsChanged
#End Region
        ''' <summary>
        ''' Each overload passes Nothing for whatever it omits and ends in the two-argument
        ''' constructor.
        ''' </summary>
        Public Sub New()
            Me.New(Nothing, Nothing)
        End Sub

        Public Sub New(settings As Tsettings)
            Me.New(Nothing, settings)
        End Sub

        Public Sub New(py As Py)
            Me.New(py, Nothing)
        End Sub

        Public Sub New(py As Py, settings As Tsettings)
            ' The presentation receives this control, the py object and the settings cast to the
            ' base type; assigning through the property raises both change events before
            ' construction finishes.
            Presentation = New DevicePresentation(Me, py, DirectCast(CObj(settings), DevicePresentationSettings))
            ' Defaults the availability mode to Enabled, so SetVisible requests toggle Enabled
            ' rather than Visible; DiscoverSettings reads the settings back from the presentation
            ' just created.
            DiscoverSettings.ParentActivitateProperty = DevicePresentationParentActivateProperty.Enabled
            ctr()
        End Sub

        ''' <summary>
        ''' The work of the control on click, run with its settings.
        ''' </summary>
        Protected MustOverride Sub RunFunction(settings As DALDATOR.Devices.Forms.Settings.DevicePresentationSettings)
        ''' <summary>
        ''' Whether the control can run its function now; drives Enabled or Visible.
        ''' </summary>
        Protected MustOverride ReadOnly Property IsEnabled As Boolean
        ''' <summary>
        ''' Overridable construction hook, called last in the constructor; the base version sets the
        ''' hand cursor.
        ''' </summary>
        Protected Overridable Sub ctr()
            Cursor = Cursors.Hand
        End Sub

		Protected Overrides Sub OnCheckedChanged(ByVal e As System.EventArgs)
			MyBase.OnCheckedChanged(e)

			' The parent gets a wait cursor and is disabled while the action runs; Finally
			' restores it even if RunFunction throws, and the exception goes to the presentation
			' instead of escaping the CheckedChanged event. This runs on every change, including
			' Checked being set in a subclass constructor.
			Presentation.UseWaitCursorAndDisableParent = True
			Try
                RunFunction(DirectCast(CObj(Settings), DevicePresentationSettings))
            Catch ex As Exception
                Presentation.HandleException(ex)
            Finally
                Presentation.UseWaitCursorAndDisableParent = False
			End Try
		End Sub

        Private Sub _presentation_SetVisible(ByRef value As String, e As EventArgs) Handles _presentation.SetVisible
            ' SetVisible may arrive on another thread: the update is marshalled to the UI thread
            ' with Invoke, and it is dropped when the window handle does not exist yet, since
            ' Invoke needs a handle.
            If InvokeRequired Then
                If IsHandleCreated Then
                    Invoke(New ThreadStart(AddressOf _presentation_SetVisible_handler))
                End If
            Else
                _presentation_SetVisible_handler()
            End If
        End Sub

        Friend Sub _presentation_SetVisible_handler()
            ' Applies IsEnabled according to the mode: Enabled mode greys the control out, Visible
            ' mode hides it, and any other mode value changes nothing.
            Select Case DiscoverSettings.ParentActivitateProperty
                Case DevicePresentationParentActivateProperty.Enabled
                    Enabled = IsEnabled
                Case DevicePresentationParentActivateProperty.Visible
                    Visible = IsEnabled
            End Select
        End Sub
    End Class


    ''' <summary>
    ''' Checkbox whose checked state becomes the bShowdialog setting of its DevicePyrSettings and is
    ''' pushed to each DevicePyrTaskButton on the same top-level control.
    ''' </summary>
    <ToolboxBitmap(GetType(UserControl))> _
    Public Class DevicePyrShowDialogCheckBox
        Inherits DeviceCheckBox(Of DevicePyrSettings)

        ''' <summary>
        ''' Starts unchecked with no py; every constructor here supplies a fresh DevicePyrSettings
        ''' instance.
        ''' </summary>
        Public Sub New()
            Me.New(Nothing, False)
        End Sub

        Public Sub New(value As Boolean)
            Me.New(Nothing, value)
        End Sub

        Public Sub New(py As Py, value As Boolean)
            MyBase.New(py, New DevicePyrSettings())

            ' Checked starts as False, so this fires OnCheckedChanged only when value is True,
            ' which runs RunFunction; before the control has a parent, TopLevelControl is Nothing
            ' and the sync step exits at once.
            Checked = value
        End Sub

        ''' <summary>
        ''' Ignores runSettings and writes through the typed Settings property; both read the same
        ''' settings object on the presentation.
        ''' </summary>
        Protected Overrides Sub RunFunction(runSettings As DevicePresentationSettings)
            Me.Settings.bShowdialog = Checked

            SyncShowdialogForAllPyrButtons()
        End Sub

        ''' <summary>
        ''' Синхронизация ShowDialog'a для всех кнопок
        ''' </summary>
        ''' <remarks></remarks>
        Friend Sub SyncShowdialogForAllPyrButtons()
            ' Until the control sits under a top-level control there is no tree to walk.
            If TopLevelControl Is Nothing Then
                Exit Sub
            End If

            SetbShowdialogForAllPyrButtons(TopLevelControl.Controls)
        End Sub

        ''' <summary>
        ''' Depth-first walk of the whole control tree: each control is tested, then its children
        ''' are visited, so nested buttons are reached too. For example, with Form &gt; Panel &gt;
        ''' DevicePyrTaskButton, the form's collection yields the panel, and the panel's collection
        ''' yields the button.
        ''' </summary>
        Friend Sub SetbShowdialogForAllPyrButtons(col As ControlCollection)
            For Each ctr As Control In col
                Dim pyrbutton = TryCast(ctr, DevicePyrTaskButton)

                If pyrbutton IsNot Nothing Then
                    pyrbutton.bShowDialog = Me.Settings.bShowdialog
                End If

                SetbShowdialogForAllPyrButtons(ctr.Controls)
            Next
        End Sub

        ''' <summary>
        ''' Only the RestoreView and VcopmdChangeMode source events reapply the flag to the buttons,
        ''' marshalled to the UI thread the same way as SetVisible; all other event names are
        ''' ignored.
        ''' </summary>
        Private Sub DevicePyrbShowDialogCheckBox_PresentationSourceObjectRaiseEvent(sender As Object, e As RaiseEventArgs) Handles MyBase.PresentationSourceObjectRaiseEvent
            Select Case e.EventName
                Case Enums.EventName.RestoreView, Enums.EventName.VcopmdChangeMode
                    If InvokeRequired Then
                        If IsHandleCreated Then
                            Invoke(New ThreadStart(AddressOf SyncShowdialogForAllPyrButtons))
                        End If
                    Else
                        SyncShowdialogForAllPyrButtons()
                    End If
            End Select
        End Sub

        Protected Overrides ReadOnly Property IsEnabled() As Boolean
            Get
                ' Checks in order, each returning False: no presentation, the presentation is not
                ' visible for pyr, or the presented object is a selected device collection. Only
                ' when none of these applies is the control available.
                If Presentation Is Nothing Then
                    Return False
                End If

                If Presentation.IsVisibleForPyr = False Then
                    Return False
                End If

                If Presentation.PresentedObjectIsDeviceCollection AndAlso Presentation.PresentedDeviceCollection.Selected Then
                    Return False
                End If

                Return True
            End Get
        End Property
    End Class
End Namespace
